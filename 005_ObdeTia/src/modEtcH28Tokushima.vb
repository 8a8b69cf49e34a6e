' Fills the その他の審査項目 worksheet of an already open Excel object with values read one item at a time
' from tempSjis.txt in the temporary folder. For each item, the global bgKani chooses the key: P4_
' keys when it is set, plain keys otherwise. The value is fetched with getItemData and then
' written in one of three ways: straight into a cell, through a result-mapping function, or
' character by character through SetStrCol, SetStrColNinzu or SetStrColKingaku. Each row is a
' fixed base number plus iRowStep, which becomes -2 for 和歌山県 partway through, so only the items
' from the 民事再生法 block onward move up two rows. Errors inside the Try are caught and reported with
' a single message box.
Option Strict Off
Option Explicit On
Module ModEtcH28Tokushima
    ''' <summary>
    ''' Name of the worksheet looked up on objExcel; every cell write in this module goes to that
    ''' sheet, including the ones made by SetStrColKingaku through its sheet argument.
    ''' </summary>
    Private szgSheetNameOrg As String = "その他の審査項目"

    ''' <summary>
    ''' objExcel is used late-bound: the sheet is looked up through its sheets member, and when
    ''' bVisible is True its visible property is set.
    ''' </summary>
    Public Sub FenvovexEtcExOutH28Tokushima(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim objBook As Object = Nothing
        Dim szTokenKaisya As String
        Dim szTokenPath As String = GetTmpFolder()
        Dim szTokenBangou As String = ""
        Dim szItemKomoku As String = ""
        Dim szRange As String = ""
        Dim iRowTopOrg As Long = 0
        Dim iRowStep As Integer = 0
        Dim szColTensyutu As String = ""
        Dim dtmFrom As Date

        AppendBackslash(szTokenPath)
        szTokenPath = szTokenPath & "tempSjis.txt"    ' 項目名とデータのペア
        ' The key/value file must exist before Excel is touched; if it is missing, the user is
        ' told and the sub returns without looking up or changing the sheet.
        If System.IO.File.Exists(szTokenPath) = False Then
            MsgBox("ファイルがありません（" & szTokenPath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Try
            ' A sheet name that cannot be found raises an exception here, which drops to the Catch
            ' below before anything is written.
            objBook = objExcel.sheets(szgSheetNameOrg)
            DeleteAddShape(objBook)
            objBook.select()

            Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
            culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

            dtmFrom = Date.Now

            ' 雇用保険
            If bgKani Then
                szItemKomoku = "P4_雇用保険"
            Else
                szItemKomoku = "koyoHoken"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            ' iRowStep is still 0 here, so the six insurance and retirement items go to column BZ
            ' on rows 11, 14, 17, 20, 23 and 26, three rows apart.
            iRowTopOrg = 11 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11
            ' 健康保険
            If bgKani Then
                szItemKomoku = "P4_健康保険"
            Else
                szItemKomoku = "kenkoHoken"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 14 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11
            ' 厚生年金
            If bgKani Then
                szItemKomoku = "P4_厚生年金"
            Else
                szItemKomoku = "koseNenkin"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 17 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11
            ' 退職金共済制度
            If bgKani Then
                szItemKomoku = "P4_退職金共済制度"
            Else
                szItemKomoku = "kentaikyo"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 20 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11
            ' 退職一時金制度
            If bgKani Then
                szItemKomoku = "P4_退職一時金制度"
            Else
                szItemKomoku = "taishokuichiji"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 23 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11
            ' 法定外労働災害補償制度
            If bgKani Then
                szItemKomoku = "P4_法定外労働災害補償制度"
            Else
                szItemKomoku = "houteigai"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 26 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 営業年数
            iRowTopOrg = 32 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_営業年数"
            Else
                szItemKomoku = "eigyoNensu"
            End If
            ' Commas are removed and the value is padded on the left to three characters, e.g.
            ' "12" becomes " 12", so SetStrCol receives a fixed-width string; row 32 set above is
            ' reused by the next three blocks as well.
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(3, " ")
            SetStrCol(objBook, szTokenBangou, "BZ", iRowTopOrg, 0, 3, 4)

            ' 初工事経験年数
            szColTensyutu = "CX"
            ' hatuKyoka has no P4_ variant, so it is read with the same key whatever bgKani is;
            ' the same holds for the 休業 items and minjiSaisei1 to minjiSaisei3.
            szTokenBangou = getItemData(szTokenPath, "hatuKyoka")
            ' The length check keeps Substring(0, 2) from throwing on short values. A 昭和 date
            ' marks CX on the current row, a 平成 date marks CX on the next row, and the era is
            ' removed before the rest goes to DC; any other prefix is written to DC unchanged and
            ' without a mark.
            If isYukoDate(szTokenBangou) AndAlso szTokenBangou.Length > 2 Then
                Select Case szTokenBangou.Substring(0, 2)
                    Case "昭和"
                        drawShouwaHeisei(objBook, szColTensyutu & iRowTopOrg)
                        szTokenBangou = szTokenBangou.Replace("昭和", "")
                    Case "平成"
                        drawShouwaHeisei(objBook, szColTensyutu & (iRowTopOrg + 1))
                        szTokenBangou = szTokenBangou.Replace("平成", "")
                End Select
                szTokenBangou = Trim(szTokenBangou)
                objBook.Cells(iRowTopOrg, "DC") = szTokenBangou
            End If

            ' 休業の有無
            szColTensyutu = "EE"
            szTokenBangou = getItemData(szTokenPath, "kyugyoNen")
            szItemKomoku = getItemData(szTokenPath, "kyugyoTuki")
            If szTokenBangou.Length > 0 Or szItemKomoku.Length > 0 Then
                objBook.Cells(iRowTopOrg, szColTensyutu) = szTokenBangou & "　" & "年　" & szItemKomoku & "　" & "か月"
            End If

            ' 休業の有無 備考
            szColTensyutu = "FL"
            szTokenBangou = getItemData(szTokenPath, "kyugyoBiko")
            If szTokenBangou.Length > 0 Then
                objBook.Cells(iRowTopOrg, szColTensyutu) = szTokenBangou
            End If

            ' 受注の減少
            Select Case szgTodo
                Case "和歌山県"
                    iRowStep = -2
                Case Else
            End Select

            iRowTopOrg = 36 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_民事再生法"
            Else
                szItemKomoku = "minjiSaisei"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            ' The 民事再生法 result goes to BZ on row 36, or row 34 for 和歌山県, and the three dates below
            ' share that row.
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 受注の減少 事由
            iRowTopOrg = 36 + iRowStep

            ' 民事再生法
            szColTensyutu = "DC"
            szTokenBangou = getItemData(szTokenPath, "minjiSaisei1")
            ' Same guard as the first-permit date, but only 平成 is stripped and no mark is drawn;
            ' the three dates go to DC, EJ and FQ of one row.
            If isYukoDate(szTokenBangou) AndAlso szTokenBangou.Length > 2 Then
                Select Case szTokenBangou.Substring(0, 2)
                    Case "平成"
                        szTokenBangou = szTokenBangou.Replace("平成", "")
                End Select
                szTokenBangou = Trim(szTokenBangou)
                objBook.Cells(iRowTopOrg, szColTensyutu) = szTokenBangou
            End If

            ' 会社更生法
            szColTensyutu = "EJ"
            szTokenBangou = getItemData(szTokenPath, "minjiSaisei2")
            If isYukoDate(szTokenBangou) AndAlso szTokenBangou.Length > 2 Then
                Select Case szTokenBangou.Substring(0, 2)
                    Case "平成"
                        szTokenBangou = szTokenBangou.Replace("平成", "")
                End Select
                szTokenBangou = Trim(szTokenBangou)
                objBook.Cells(iRowTopOrg, szColTensyutu) = szTokenBangou
            End If

            ' 特別清算
            szColTensyutu = "FQ"
            szTokenBangou = getItemData(szTokenPath, "minjiSaisei3")
            If isYukoDate(szTokenBangou) AndAlso szTokenBangou.Length > 2 Then
                Select Case szTokenBangou.Substring(0, 2)
                    Case "平成"
                        szTokenBangou = szTokenBangou.Replace("平成", "")
                End Select
                szTokenBangou = Trim(szTokenBangou)
                objBook.Cells(iRowTopOrg, szColTensyutu) = szTokenBangou
            End If

            ' 防災協定有無
            If bgKani Then
                szItemKomoku = "P4_防災協定有無"
            Else
                szItemKomoku = "bosai"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 42 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 営業停止
            If bgKani Then
                szItemKomoku = "P4_営業停止"
            Else
                szItemKomoku = "eigyoTeisi"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 48 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 指示処分
            If bgKani Then
                szItemKomoku = "P4_指示処分"
            Else
                szItemKomoku = "sijiShobun"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 51 + iRowStep
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 監査受審状況
            If bgKani Then
                szItemKomoku = "P4_監査受審状況"
            Else
                szItemKomoku = "kansa"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            iRowTopOrg = 57 + iRowStep
            ' Unlike the other yes/no items, this one is mapped with getKansaResult rather than
            ' getHokenResult.
            objBook.Cells(iRowTopOrg, "BZ") = getKansaResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 一級経理事務士
            If bgKani Then
                szItemKomoku = "P4_一級経理事務士"
            Else
                szItemKomoku = "konin"
            End If
            iRowTopOrg = 60 + iRowStep
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            ' Headcounts are stripped of commas and padded to four characters for SetStrColNinzu,
            ' e.g. "3" becomes "   3".
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(4, " ")
            SetStrColNinzu(objBook, szTokenBangou, "BZ", iRowTopOrg)

            ' 二級経理事務士
            If bgKani Then
                szItemKomoku = "P4_二級経理事務士"
            Else
                szItemKomoku = "nikyu"
            End If
            iRowTopOrg = 63 + iRowStep
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(4, " ")
            SetStrColNinzu(objBook, szTokenBangou, "BZ", iRowTopOrg)

            ' 額
            iRowTopOrg = 70 + iRowStep

            If bgKani Then
                szItemKomoku = "P4_研究開発費"
            Else
                szItemKomoku = "kenkyuHekin"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(10, " ")
            ' For 和歌山県 the amount is written at the fixed row 70, while the EB and FP values below
            ' use iRowTopOrg, which is 68 there.
            Select Case szgTodo
                Case "和歌山県"
                    SetStrColKingaku(objBook, szTokenBangou, "BZ", 70)
                Case Else
                    SetStrColKingaku(objBook, szTokenBangou, "BZ", iRowTopOrg)
            End Select

            '研究開発費　その他
            If bgKani Then
                szItemKomoku = "P4_研究開発費"
            Else
                szItemKomoku = "kenkyuKijyun"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(10, " ")
            ' EB and FP get ten-character padded values through SetStrCol with the same width and
            ' step arguments, while the BZ amount above goes through SetStrColKingaku.
            SetStrCol(objBook, szTokenBangou, "EB", iRowTopOrg, 0, 10, 3)
            If bgKani Then
                szItemKomoku = "P4_研究開発費"
            Else
                szItemKomoku = "kenkyuPre"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(10, " ")
            SetStrCol(objBook, szTokenBangou, "FP", iRowTopOrg, 0, 10, 3)

            ' 建設機械台数
            iRowTopOrg = 77 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_建設機械台数"
            Else
                szItemKomoku = "kikai"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            szTokenBangou = szTokenBangou.Replace(",", "")
            szTokenBangou = szTokenBangou.PadLeft(3, " ")
            SetStrCol(objBook, szTokenBangou, "BZ", iRowTopOrg, 0, 3, 4)

            ' ISO9001
            iRowTopOrg = 83 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_ISO9001"
            Else
                szItemKomoku = "iso9001"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' ISO14001
            iRowTopOrg = 86 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_ISO14001"
            Else
                szItemKomoku = "iso14001"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            objBook.Cells(iRowTopOrg, "BZ") = getHokenResult(szTokenBangou)
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 若年技術職員の継続的育成
            iRowTopOrg = 92 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_若年技術職員継続的育成"
            Else
                szItemKomoku = "jyakunenkeizoku"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            objBook.Cells(iRowTopOrg, "BZ") = getJyakunenResult(szTokenBangou)
            ' Underline is cleared explicitly on each cell this block writes, whatever underline
            ' the cell already had.
            objBook.Range("BZ" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' A, B and C stay 0 unless their item text is numeric; they are used only to compute
            ' the two percentages when the file supplies none.
            Dim intA As Integer = 0
            Dim intB As Integer = 0
            Dim intC As Integer = 0

            ' 技術職員数　A
            If bgKani Then
                szItemKomoku = "P4_技術職員数A"
            Else
                szItemKomoku = "jyakunenA"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            If IsNumeric(szTokenBangou) Then
                ' With Option Strict Off the numeric string is converted to Integer implicitly
                ' here.
                intA = szTokenBangou
            End If
            ' The text format is applied before the value is stored, so Excel keeps the string as
            ' read instead of converting it to a number.
            objBook.Range("DG" & (iRowTopOrg)).NumberFormatLocal = "@"
            objBook.Cells(iRowTopOrg, "DG") = szTokenBangou
            objBook.Range("DG" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            ' 技術職員数　B
            If bgKani Then
                szItemKomoku = "P4_技術職員数B"
            Else
                szItemKomoku = "jyakunenB"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            If IsNumeric(szTokenBangou) Then
                intB = szTokenBangou
            End If
            objBook.Range("EN" & (iRowTopOrg)).NumberFormatLocal = "@"
            objBook.Cells(iRowTopOrg, "EN") = szTokenBangou
            objBook.Range("EN" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone


            ' 技術職員数の割合[％]
            If bgKani Then
                szItemKomoku = "P4_JYAKUNENBA"
            Else
                szItemKomoku = "jyakunenBA"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            ' If the file has no ratio, B/A is computed as a percentage truncated to one decimal:
            ' A=7 and B=2 give 2/7*1000 = 285.7, floored to 285, then divided by 10 to give 28.5.
            ' The intA > 0 test avoids dividing by zero; when A is 0, the cell gets the empty
            ' string.
            If szTokenBangou.Length = 0 And intA > 0 Then
                ' The Double result is stored in the string implicitly, then passed to dispNumKeta
                ' with 1 before being written.
                szTokenBangou = Math.Floor((intB / intA) * 1000) / 10
                szTokenBangou = dispNumKeta(szTokenBangou, 1)
            End If
            objBook.Range("FU" & (iRowTopOrg)).NumberFormatLocal = "@"
            objBook.Cells(iRowTopOrg, "FU") = szTokenBangou
            objBook.Range("FU" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone


            ' 新規若年技術職員の育成
            iRowTopOrg = 96 + iRowStep
            If bgKani Then
                szItemKomoku = "P4_新規若年技術職員育成"
            Else
                szItemKomoku = "jyakunensinki"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            objBook.Cells(iRowTopOrg, "BZ") = getJyakunenResult(szTokenBangou)
            objBook.Range("BZ" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            objBook.Cells(iRowTopOrg, "BZ").font.size = 11

            ' 技術職員数　C
            If bgKani Then
                szItemKomoku = "P4_技術職員数C"
            Else
                szItemKomoku = "jyakunenC"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            If IsNumeric(szTokenBangou) Then
                intC = szTokenBangou
            End If
            objBook.Range("EN" & (iRowTopOrg)).NumberFormatLocal = "@"
            objBook.Cells(iRowTopOrg, "EN") = szTokenBangou
            objBook.Range("EN" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone


            ' 技術職員数の割合[％]
            If bgKani Then
                szItemKomoku = "P4_JYAKUNENCA"
            Else
                szItemKomoku = "jyakunenCA"
            End If
            szTokenBangou = getItemData(szTokenPath, szItemKomoku)
            If szTokenBangou.Length = 0 And intA > 0 Then
                ' Same rule for C/A, reusing A from the row-92 block: A=8 and C=3 give 375 after
                ' flooring, so the cell gets 37.5.
                szTokenBangou = Math.Floor((intC / intA) * 1000) / 10
                szTokenBangou = dispNumKeta(szTokenBangou, 1)
            End If
            objBook.Range("FU" & (iRowTopOrg)).NumberFormatLocal = "@"
            objBook.Cells(iRowTopOrg, "FU") = szTokenBangou
            objBook.Range("FU" & iRowTopOrg).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone


            ' シート終了処理
            If bVisible = True Then
                objBook.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any failure, such as a missing sheet, ends here with one generic message; cells
            ' written before the error stay written, and the sub returns normally.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ' 金額項目は両側セット
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        ' Writes up to ten characters of szStr, one per cell, across row iRow starting from szCol.
        ' Callers pad the value to ten characters, so each index from 0 to 9 exists, and a longer
        ' string has only its first ten characters written. Empty input writes nothing.
        Dim i As Integer
        Dim szTokenStr As String = ""
        Dim szSetCol As String = ""
        Dim j As Integer = 0

        ' 空じゃなければ
        If szStr.Length <> 0 Then
            For i = 0 To 9     '連続するスペース区切りで最高10入ると仮定
                If szStr.Length >= i Then
                    szTokenStr = szStr.Substring(i, 1)
                Else
                    szTokenStr = ""
                End If
                ' j is the column offset handed to GetSzCol. It grows by 5 after characters 0, 3
                ' and 6 and by 4 after the others, giving offsets 0, 5, 9, 13, 18, 22, 26, 31, 35
                ' and 39, which splits the ten characters into groups of 1, 3, 3 and 3.
                szSetCol = GetSzCol(szCol, j)
                sheet.cells(iRow, szSetCol).Value = szTokenStr
                ' Each character cell also has its underline cleared and its font size set to 11,
                ' matching the other BZ cells on the sheet.
                sheet.cells(iRow, szSetCol).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
                sheet.Cells(iRow, szSetCol).font.size = 11
                Select Case i
                    Case 0, 3, 6
                        j = j + 5
                    Case Else
                        j = j + 4
                End Select
            Next
        End If

    End Sub

End Module
