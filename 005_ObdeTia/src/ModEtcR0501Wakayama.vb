' Fills the 社会性等 sheet of an already opened Excel workbook with values read by key from the
' temporary file tempSjis.txt. All Excel access is late-bound through Object references, which
' Option Strict Off allows. The public routine chooses each key by the global bgKani flag, reads
' it through ModExcel.getItemData, and writes it to fixed rows at column BO and further right,
' sometimes one character per cell through SetStrColNum or SetStrColKingaku. Dates are split into
' two-digit year, month and day under a Japanese-calendar culture. For the permit date, Add二重線
' also draws double lines through drawLineExe over two of three stacked slots.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Module ModEtcR0501Wakayama

    ''' <summary>
    ''' Sheet name looked up in objExcel.sheets. A workbook without a sheet of exactly this name
    ''' makes that lookup throw, and the Catch turns the error into its generic message.
    ''' </summary>
    Private szgSheetNameOrg As String = "別紙3_社会性等"

    '********************************************************************************
    '処理概要   :   社会性等のExcel出力処理
    '********************************************************************************
    Public Sub FenvovexEtcExOutR0501Wakayama(ByRef objExcel As Object, bVisible As Boolean)
        '共通
        Dim tmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(tmpFolder)
        tmpFolder &= "tempSjis.txt"
        ' The existence check sits outside the Try. A missing temp file therefore gets its own
        ' message naming the full path, and the workbook is never touched.
        If System.IO.File.Exists(tmpFolder) = False Then
            MsgBox("ファイルがありません（" & tmpFolder & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim sItem As String = ""
        Dim sKyugyoTuki As String = ""

        Dim szItemName As String = ""   '項目名称
        Dim lRow As Long = 0
        ' iKubun stays 0 throughout and is set to 0 again before the CPD block, so every row below
        ' is exactly the constant added to it.
        Dim iKubun As Integer = 0   '1～のレコード数

        Try
            'シートをセット（"別紙3_社会性等"）
            '-------------------------------------------------------------
            objSheet = objExcel.sheets(szgSheetNameOrg)

            ' Runs once, before any line shapes are added by drawLineExe in this call.
            Call ModExcel.DeleteAddShape(objSheet)

            objSheet.select()

            ' With JapaneseCalendar on a ja-JP culture, the later ToString("yy") yields the era
            ' year rather than the Gregorian one; a date in 2021 formats as 03, not 21.
            Dim cultureTemp As New System.Globalization.CultureInfo("ja-JP", True)
            cultureTemp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            ' The current time is captured once and reused for every date conversion below.
            Dim dtmNow As DateTime = Now

            '雇用保険
            If bgKani = True Then
                szItemName = "P4_雇用保険"
            Else
                szItemName = "koyoHoken"
            End If
            ' Every item follows one pattern: choose the key by bgKani (P4_ keys when True,
            ' romanized keys otherwise), read it from the temp file, and write the converted
            ' result to column BO of a fixed row.
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 10 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            ' Only the first two insurance rows use font size 10; every later single-cell item
            ' uses 11.
            objSheet.Cells(lRow, "BO").font.size = 10

            '健康保険
            If bgKani = True Then
                szItemName = "P4_健康保険"
            Else
                szItemName = "kenkoHoken"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 13 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 10

            '厚生年金
            If bgKani = True Then
                szItemName = "P4_厚生年金"
            Else
                szItemName = "koseNenkin"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 16 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '退職金共済制度
            If bgKani = True Then
                szItemName = "P4_退職金共済制度"
            Else
                szItemName = "kentaikyo"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 19 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '退職一時金制度
            If bgKani = True Then
                szItemName = "P4_退職一時金制度"
            Else
                szItemName = "taishokuichiji"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 22 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '法定外労働災害補償制度
            If bgKani = True Then
                szItemName = "P4_法定外労働災害補償制度"
            Else
                szItemName = "houteigai"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 25 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '若年技術職員の継続的育成
            lRow = 28 + iKubun
            If bgKani = True Then
                szItemName = "P4_若年技術職員継続的育成"
            Else
                szItemName = "jyakunenkeizoku"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            objSheet.Cells(lRow, "BO") = ModEtc.getJyakunenResult(sItem)
            objSheet.Range("BO" & lRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lRow, "BO").font.size = 11
            ' These counts default to 0 when the stored text is not numeric. A 0 in iJyakunen
            ' disables both fallback ratios below, while a 0 in iTyuuken or iSeishonen just gives
            ' a computed ratio of 0.
            Dim iJyakunen As Integer = 0
            Dim iTyuuken As Integer = 0
            Dim iSeishonen As Integer = 0
            If bgKani = True Then
                szItemName = "P4_技術職員数A"
            Else
                szItemName = "jyakunenA"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            ' IsNumeric guards CInt against throwing. CInt rounds decimal text half to even, so
            ' "2.5" becomes 2 while the cell still shows "2.5".
            If (IsNumeric(sItem)) Then
                iJyakunen = CInt(sItem)
            End If
            ' Text format is set before the value is written, so Excel keeps the raw string
            ' instead of converting it to a number or date.
            objSheet.Range("CT" & lRow).NumberFormatLocal = "@"
            objSheet.Cells(lRow, "CT") = sItem
            objSheet.Range("CT" & lRow).Font.Underline = xlUnderlineStyleNone
            If bgKani = True Then
                szItemName = "P4_技術職員数B"
            Else
                szItemName = "jyakunenB"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (IsNumeric(sItem)) Then
                iTyuuken = CInt(sItem)
            End If
            objSheet.Range("EA" & lRow).NumberFormatLocal = "@"
            objSheet.Cells(lRow, "EA") = sItem
            objSheet.Range("EA" & lRow).Font.Underline = xlUnderlineStyleNone
            If (bgKani = True) Then
                szItemName = "P4_JYAKUNENBA"
            Else
                szItemName = "jyakunenBA"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            ' When no stored ratio exists, B over A is computed as a percentage truncated to one
            ' decimal. B=3 and A=7 gives 3/7*1000 = 428.57, floored to 428, then divided by 10 =
            ' 42.8. With A at 0 the cell is written empty instead.
            If (sItem.Length = 0 And iJyakunen > 0) Then
                sItem = CStr(Math.Floor(iTyuuken / iJyakunen * 1000) / 10)
                sItem = ModString.dispNumKeta(sItem, 1)
            End If
            objSheet.Range("FH" & lRow).NumberFormatLocal = "@"
            objSheet.Cells(lRow, "FH") = sItem
            objSheet.Range("FH" & lRow).Font.Underline = xlUnderlineStyleNone

            '新規若年技術職員の育成
            lRow = 32 + iKubun
            If bgKani = True Then
                szItemName = "P4_新規若年技術職員育成"
            Else
                szItemName = "jyakunensinki"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            objSheet.Cells(lRow, "BO") = ModEtc.getJyakunenResult(sItem)
            objSheet.Range("BO" & lRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lRow, "BO").font.size = 11
            If bgKani = True Then
                szItemName = "P4_技術職員数C"
            Else
                szItemName = "jyakunenC"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (IsNumeric(sItem)) Then
                iSeishonen = CInt(sItem)
            End If
            objSheet.Range("EA" & lRow).NumberFormatLocal = "@"
            objSheet.Cells(lRow, "EA") = sItem
            objSheet.Range("EA" & lRow).Font.Underline = xlUnderlineStyleNone
            If (bgKani = True) Then
                szItemName = "P4_JYAKUNENCA"
            Else
                szItemName = "jyakunenCA"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            ' Same fallback using the C count over the same A count; C=2 and A=8 gives 250/10 =
            ' 25.
            If (sItem.Length = 0 And iJyakunen > 0) Then
                sItem = CStr(Math.Floor(iSeishonen / iJyakunen * 1000) / 10)
                sItem = ModString.dispNumKeta(sItem, 1)
            End If
            objSheet.Range("FH" & lRow).NumberFormatLocal = "@"
            objSheet.Cells(lRow, "FH") = sItem
            objSheet.Range("FH" & lRow).Font.Underline = xlUnderlineStyleNone

            iKubun = 0
            'CPD対象事業者名(単位)
            lRow = 35 + iKubun
            szItemName = "CPDtani"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            ' Commas are stripped and the value right-aligned with spaces to the eight cells
            ' SetStrColNum fills, so "1,234" becomes "    1234" and lands in the last four cells.
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(8, " "c)
            Call SetStrColNum(objSheet, sItem, "BO", lRow, 8)

            'CPD対象事業者名(点数)
            szItemName = "CPDeng"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(6, " "c)
            ' Points go on the same row 35 starting at EH, six characters wide.
            Call SetStrColNum(objSheet, sItem, "EH", lRow, 6)


            'CPD取得者(休職の者控除後)
            lRow = 38 + iKubun
            ' The three CPD counts on row 38 share the six-character width but start at BO, DI and
            ' FI.
            szItemName = "CPDginokoujyo"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(6, " "c)
            Call SetStrColNum(objSheet, sItem, "BO", lRow, 6)

            'CPD取得者(休職の者)
            szItemName = "CPDginonum"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(6, " "c)
            Call SetStrColNum(objSheet, sItem, "DI", lRow, 6)

            'CPD取得単位数
            szItemName = "CPDkojyo"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(6, " "c)
            Call SetStrColNum(objSheet, sItem, "FI", lRow, 6)

            '女性建設業技能者の育成・確保の推進
            lRow = 41 + iKubun
            szItemName = "woman"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            ' Only the first character of the stored value is kept; an empty value writes an empty
            ' cell.
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Range("BO" & lRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lRow, "BO").font.size = 11

            '次世代育成支援推進法に基づく認定基準
            lRow = 44 + iKubun
            szItemName = "jisedai"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Range("BO" & lRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lRow, "BO").font.size = 11

            '青少年の雇用の促進等に関する法律に基づく認定基準
            lRow = 47 + iKubun
            szItemName = "seishonen"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Range("BO" & lRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lRow, "BO").font.size = 11

            '若者の採用・育成に積極的で若者雇用を支援する建設企業
            lRow = 50 + iKubun
            szItemName = "ccus"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Range("BO" & lRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lRow, "BO").font.size = 11

            '営業年数
            lRow = 58 + iKubun
            If bgKani = True Then
                szItemName = "P4_営業年数"
            Else
                szItemName = "eigyoNensu"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(3, " "c)
            ' The business-years value is padded to three characters before SetStrCol spreads it
            ' from BO.
            Call ModEtc.SetStrCol(objSheet, sItem, "BO", lRow, 0, 3, 4)

            ' True for these five prefectures only. Add二重線 then bases its line spacing on 1.5
            ' times the cell height.
            Dim bTodo As Boolean = False
            If (szgTodo = "千葉県" OrElse szgTodo = "新潟県" OrElse szgTodo = "静岡県" OrElse szgTodo = "広島県" OrElse szgTodo = "沖縄県") Then
                bTodo = True
            End If

            '許可日
            sItem = ModExcel.getItemData(tmpFolder, "hatuKyoka")
            ' The raw stored text is kept because sItem is overwritten by the era conversion, and
            ' the raw text drives the validity check and wrkDate.
            Dim hatuKyoka As String = sItem
            If (ModExcel.isYukoDate(sItem) = True) Then
                sItem = ModDateCommon.getWareki(sItem, 1)
                If (sItem.Length > 2) Then
                    ' For 山形県 no lines are drawn, but the date cells are still filled. Otherwise
                    ' each era draws over two of the slots 0, 1 and 2 of CK:CO and leaves one: 昭和
                    ' leaves 0, 平成 leaves 1, 令和 leaves 2.
                    If (szgTodo = "山形県") Then

                    ElseIf (sItem.Substring(0, 2) = "昭和") Then
                        '数字が重なる箇所があるため、罫線追加を加える対応
                        Add二重線(objSheet, "CK" & lRow, "CO" & lRow, 1, bTodo)

                        Add二重線(objSheet, "CK" & lRow, "CO" & lRow, 2, bTodo)
                        sItem = sItem.Replace("昭和", "")
                    ElseIf (sItem.Substring(0, 2) = "平成") Then
                        Add二重線(objSheet, "CK" & lRow, "CO" & lRow, 0, bTodo)

                        Add二重線(objSheet, "CK" & lRow, "CO" & lRow, 2, bTodo)
                        sItem = sItem.Replace("平成", "")
                    ElseIf (sItem.Substring(0, 2) = "令和") Then
                        Add二重線(objSheet, "CK" & lRow, "CO" & lRow, 0, bTodo)

                        Add二重線(objSheet, "CK" & lRow, "CO" & lRow, 1, bTodo)
                        sItem = sItem.Replace("令和", "")
                    End If
                    sItem = Trim(sItem)

                    Dim wrkDate As DateTime = dtmNow.ToString(hatuKyoka, cultureTemp)

                    ' These three cells are addressed as row 58 directly, not through lRow, and yy
                    ' gives the two-digit era year under cultureTemp.
                    objSheet.Range("CQ58").value = wrkDate.ToString("yy", cultureTemp)
                    objSheet.Range("CZ58").value = wrkDate.ToString("MM", cultureTemp)
                    objSheet.Range("DI58").value = wrkDate.ToString("dd", cultureTemp)
                End If
            End If

            sItem = ModExcel.getItemData(tmpFolder, "kyugyoNen")
            sKyugyoTuki = ModExcel.getItemData(tmpFolder, "kyugyoTuki")
            ' Suspension year and month are written together whenever either one is present, so
            ' one of them can be written blank; lRow is still 58 here.
            If (sItem.Length > 0 Or sKyugyoTuki.Length > 0) Then
                objSheet.Cells(lRow, "DR") = sItem
                objSheet.Cells(lRow, "EI") = sKyugyoTuki
            End If
            sItem = ModExcel.getItemData(tmpFolder, "kyugyoBiko")
            ' The remarks cell is written only when text exists, so an empty value leaves EY
            ' untouched.
            If (sItem.Length > 0) Then
                objSheet.Cells(lRow, "EY") = sItem
            End If

            '民事再生法
            lRow = 62 + iKubun
            If bgKani = True Then
                szItemName = "P4_民事再生法"
            Else
                szItemName = "minjiSaisei"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '年月日
            Dim hidukeJikeiei As String
            sItem = ModExcel.getItemData(tmpFolder, "minjiSaisei1")
            hidukeJikeiei = sItem
            ' Unlike the permit date, getWareki runs before the validity check, which tests the
            ' original text. Only the 平成 and 令和 prefixes are handled here, and no lines are drawn.
            sItem = ModDateCommon.getWareki(sItem, 1)
            If (ModExcel.isYukoDate(hidukeJikeiei) AndAlso sItem.Length > 2) Then
                If (sItem.Substring(0, 2) = "平成") Then
                    sItem = sItem.Replace("平成", "")
                ElseIf (sItem.Substring(0, 2) = "令和") Then
                    sItem = sItem.Replace("令和", "")
                End If
                sItem = Trim(sItem)
                Dim wrkDate As DateTime = dtmNow.ToString(hidukeJikeiei, cultureTemp)
                ' The first civil-rehabilitation date goes to CQ/CZ/DI of row 62, the same columns
                ' the permit date used on row 58.
                objSheet.Cells(lRow, "CQ") = wrkDate.ToString("yy", cultureTemp)
                objSheet.Cells(lRow, "CZ") = wrkDate.ToString("MM", cultureTemp)
                objSheet.Cells(lRow, "DI") = wrkDate.ToString("dd", cultureTemp)
            End If
            ' The second and third dates repeat these steps into DX/EG/EP and FE/FN/FW on the same
            ' row 62.
            sItem = ModExcel.getItemData(tmpFolder, "minjiSaisei2")
            Dim hidukeSaimuChohyo As String
            hidukeSaimuChohyo = sItem
            sItem = ModDateCommon.getWareki(sItem, 1)
            If (ModExcel.isYukoDate(hidukeSaimuChohyo) AndAlso sItem.Length > 2) Then
                If (sItem.Substring(0, 2) = "平成") Then
                    sItem = sItem.Replace("平成", "")
                ElseIf (sItem.Substring(0, 2) = "令和") Then
                    sItem = sItem.Replace("令和", "")
                End If
                sItem = Trim(sItem)
                Dim wrkDate As DateTime = dtmNow.ToString(hidukeSaimuChohyo, cultureTemp)
                objSheet.Cells(lRow, "DX") = wrkDate.ToString("yy", cultureTemp)
                objSheet.Cells(lRow, "EG") = wrkDate.ToString("MM", cultureTemp)
                objSheet.Cells(lRow, "EP") = wrkDate.ToString("dd", cultureTemp)
            End If
            sItem = ModExcel.getItemData(tmpFolder, "minjiSaisei3")
            Dim hidukeKeikakuTeishutu As String
            hidukeKeikakuTeishutu = sItem
            sItem = ModDateCommon.getWareki(sItem, 1)
            If (ModExcel.isYukoDate(hidukeKeikakuTeishutu) AndAlso sItem.Length > 2) Then
                If (sItem.Substring(0, 2) = "平成") Then
                    sItem = sItem.Replace("平成", "")
                ElseIf (sItem.Substring(0, 2) = "令和") Then
                    sItem = sItem.Replace("令和", "")
                End If
                sItem = Trim(sItem)
                Dim wrkDate As DateTime = dtmNow.ToString(hidukeKeikakuTeishutu, cultureTemp)
                objSheet.Cells(lRow, "FE") = wrkDate.ToString("yy", cultureTemp)
                objSheet.Cells(lRow, "FN") = wrkDate.ToString("MM", cultureTemp)
                objSheet.Cells(lRow, "FW") = wrkDate.ToString("dd", cultureTemp)
            End If

            '自治体との災害時協力協定の有無
            If bgKani = True Then
                szItemName = "P4_防災協定有無"
            Else
                szItemName = "bosai"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 68 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '営業停止
            If bgKani = True Then
                szItemName = "P4_営業停止"
            Else
                szItemName = "eigyoTeisi"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 74 + iKubun
            ' Business suspension and instruction disposal use rows 74 and 77 with the same result
            ' conversion as the insurance items.
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11
            If bgKani = True Then
                szItemName = "P4_指示処分"
            Else
                szItemName = "sijiShobun"
            End If

            '指示処分
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 77 + iKubun
            objSheet.Cells(lRow, "BO") = ModEtc.getHokenResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '会計監査人による会計監査
            If bgKani = True Then
                szItemName = "P4_監査受審状況"
            Else
                szItemName = "kansa"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            lRow = 83 + iKubun
            ' The audit item uses getKansaResult rather than getHokenResult.
            objSheet.Cells(lRow, "BO") = ModEtc.getKansaResult(sItem)
            objSheet.Cells(lRow, "BO").font.size = 11

            '一級経理事務士の数
            If bgKani = True Then
                szItemName = "P4_一級経理事務士"
            Else
                szItemName = "konin"
            End If
            lRow = 86 + iKubun
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(4, " "c)
            ' Staff counts are padded to four characters before SetStrColNinzu spreads them from
            ' BO.
            Call ModEtc.SetStrColNinzu(objSheet, sItem, "BO", lRow)

            '二級経理事務士の数
            If bgKani = True Then
                szItemName = "P4_二級経理事務士"
            Else
                szItemName = "nikyu"
            End If
            lRow = 89 + iKubun
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(4, " "c)
            Call ModEtc.SetStrColNinzu(objSheet, sItem, "BO", lRow)

            '研究開発費の額
            lRow = 95 + iKubun
            If bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuHekin"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(10, " "c)
            ' The amount is padded to the ten characters SetStrColKingaku always writes;
            ' "1,234,567" becomes "   1234567".
            SetStrColKingaku(objSheet, sItem, "BO", lRow)

            '研究開発費の額の元受完成工事高に占める割合
            If bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuKijyun"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(10, " "c)
            ' The ratio and growth values share row 95 with the amount and start at DN and FB.
            Call ModEtc.SetStrCol(objSheet, sItem, "DN", lRow, 0, 10, 3)
            If bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuPre"
            End If

            '研究開発費の額の前年度との増加率
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(10, " "c)
            Call ModEtc.SetStrCol(objSheet, sItem, "FB", lRow, 0, 10, 3)

            '機械の台数の合計
            lRow = 102 + iKubun
            If bgKani = True Then
                szItemName = "P4_建設機械台数"
            Else
                szItemName = "kikai"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            sItem = sItem.Replace(",", "")
            sItem = sItem.PadLeft(3, " "c)
            Call ModEtc.SetStrCol(objSheet, sItem, "BO", lRow, 0, 3, 4)

            'エコアクション21
            lRow = 108 + iKubun
            szItemName = "eco21"
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Cells(lRow, "BO").font.size = 11

            'ISO9001
            lRow = 111 + iKubun
            If bgKani = True Then
                szItemName = "P4_ISO9001"
            Else
                szItemName = "iso9001"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Cells(lRow, "BO").font.size = 11

            'ISO14001
            lRow = 114 + iKubun
            If bgKani = True Then
                szItemName = "P4_ISO14001"
            Else
                szItemName = "iso14001"
            End If
            sItem = ModExcel.getItemData(tmpFolder, szItemName)
            If (sItem.Length > 1) Then sItem = sItem.Substring(0, 1)
            objSheet.Cells(lRow, "BO") = sItem
            objSheet.Cells(lRow, "BO").font.size = 11

            ' The sheet is activated and Excel made visible only on request; otherwise visibility
            ' is left as the caller set it.
            If (bVisible = True) Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any exception from the block, including a missing sheet or an automation failure,
            ' ends here, and cells already written stay as they are.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, Optional bNumRow3 As Boolean = False)
        Dim left1 As Integer = 0
        Dim top1 As Integer = 0
        Dim width2 As Integer = 0
        Dim height1 As Integer = 0

        Dim nextLeft As Integer = 0
        Dim nextTop As Integer = 0
        Dim nextRight As Integer = 0
        Dim nextBottom As Integer = 0

        ' Excel positions are Doubles but are stored in Integer variables, so fractional points
        ' are rounded half to even.
        left1 = sheet.Range(szRange1).Left
        top1 = sheet.Range(szRange1).Top

        ' The width runs from szRange1's left edge to szRange2's right edge; CK at left 300 and CO
        ' at left 340 with width 10 gives 50.
        width2 = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - left1
        height1 = sheet.Range(szRange1).Height

        If (bNumRow3 = True) Then
            ' The product is rounded back to Integer, so a height of 13 gives 19.5, stored as 20.
            height1 = height1 * 1.5
        End If

        nextLeft = left1
        nextRight = left1 + width2
        ' height1 / 2 is floating division, rounded on assignment; top 100 and height 13 give
        ' 104.5, stored as 104.
        nextTop = top1 + height1 / 2 - 2
        nextBottom = top1 + height1 / 2 + 2

        Select Case iIndex
            Case 1
                nextTop = nextTop + height1 / 2
                nextBottom = nextBottom + height1 / 2
            Case 2
                nextTop = nextTop + height1
                nextBottom = nextBottom + height1
        End Select
        ' Each call passes the same y for both ends, so both lines are horizontal.
        drawLineExe(sheet, nextLeft, nextTop, nextRight, nextTop)
        drawLineExe(sheet, nextLeft, nextBottom, nextRight, nextBottom)
    End Sub

    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' With bgPrintImage False nothing is drawn and the shape counter stays unchanged.
        If (bgPrintImage = True) Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a leading space before a non-negative number, which Trim removes. A
                ' counter of 4 names the line KCSHAPE5, and the counter is advanced afterward so
                ' each line gets a distinct name.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    'Excelにテキスト書き出し
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        ' Writes exactly ten characters of szStr, one per cell from szCol. The offset passed to
        ' GetSzCol grows by 5 after the 1st, 4th and 7th characters and by 4 otherwise, giving 0,
        ' 5, 9, 13, 18, 22, 26, 31, 35, 39, so the wider gaps separate groups of three counted
        ' from the right.
        Dim i As Integer = 0
        Dim str1 As String = ""
        Dim sRef As String = ""
        Dim iCol As Integer = 0
        '引数のチェック
        If (szStr.Length = 0) Then
            Exit Sub
        End If
        With sheet
            iCol = 0
            For i = 0 To 10 - 1

                '1文字読込
                If (szStr.Length >= i) Then
                    str1 = szStr.Substring(i, 1)
                Else
                    str1 = ""
                End If

                '1文字セット
                sRef = GetSzCol(szCol, iCol)
                ' Each written cell also loses its underline and gets font size 11, overriding
                ' whatever the cell had.
                .cells(iRow, sRef).Value = str1
                .cells(iRow, sRef).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, sRef).font.size = 11

                Select Case i
                    Case 0, 3, 6
                        iCol = iCol + 5
                    Case Else
                        iCol = iCol + 4
                End Select
            Next
        End With
    End Sub

    'Excelにテキスト書き出し
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        ' Same per-character writer with a caller-given width iNum. The extra column is added when
        ' 3, 6 or 9 characters remain to the right: for iNum 6 the offsets are 0, 4, 8, 13, 17,
        ' 21, and for iNum 8 they are 0, 4, 9, 13, 17, 22, 26, 30.
        Dim i As Integer = 0
        Dim str1 As String = ""
        Dim sRef As String = ""
        Dim iCol As Integer = 0
        '引数のチェック
        If (szStr.Length = 0) Then
            Exit Sub
        End If
        With sheet
            iCol = 0
            ' Only the first iNum characters are written. PadLeft never shortens, so a longer
            ' value loses its rightmost characters.
            For i = 0 To iNum - 1

                '1文字読込
                If (szStr.Length >= i) Then
                    str1 = szStr.Substring(i, 1)
                Else
                    str1 = ""
                End If

                '1文字セット
                sRef = GetSzCol(szCol, iCol)
                .cells(iRow, sRef).Value = str1
                .cells(iRow, sRef).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, sRef).font.size = 11

                ' The count of characters still to the right decides the gap, which keeps groups
                ' of three aligned from the right for any width.
                Select Case (iNum - (i + 1))
                    Case 3, 6, 9
                        iCol = iCol + 5
                    Case Else
                        iCol = iCol + 4
                End Select
            Next
        End With
    End Sub


End Module
