' Fills the 'other review items' worksheet of an open Excel workbook from the key/value data in a
' temp text file. The public routine reads each item by key and converts it to cell text: result
' texts, padded digit strings, Japanese-era dates and computed ratios. It then writes the text to
' fixed cells, mostly in column BP. When ModMain.bgKani is true it reads P4_-prefixed keys, and
' otherwise romanized keys. Private helpers spread an amount's digits across columns and draw
' double strike lines as shapes, numbered from the shared counter ModMain.igKousinShpNum. Excel is
' reached late-bound through Object, which Option Strict Off allows.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Module ModEtcH28Tochigi

    ''' <summary>
    ''' Name of the worksheet looked up in the passed workbook. If the workbook has no sheet with
    ''' this name, objExcel.sheets throws and the error lands in the catch block.
    ''' </summary>
    Private szgSheetNameOrg As String = "その他審査項目"

    '=========================================================================================
    ' 機能      : エクセルにその他審査項目データを設定する
    ' 
    ' 返り値    : なし
    '=========================================================================================
    Public Sub FenvovexEtcExOutH28Tochigi(ByRef objExcel As Object, ByVal bVisible As Boolean)

        Dim TmpFileName As String

        ' The source file is tempSjis.txt in the folder from ModFolder.GetTmpFolder.
        ' AppendBackslash is applied to the folder path before the file name is joined on.
        TmpFileName = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(TmpFileName)
        TmpFileName = TmpFileName & "tempSjis.txt"

        ' When the file is missing, the user is told and the routine returns before the workbook
        ' is touched, so no shapes are deleted.
        If File.Exists(TmpFileName) = False Then

            MsgBox("ファイルがありません（" & TmpFileName & "）", MsgBoxStyle.Information, "エクセル出力")

            Exit Sub

        End If

        Dim objSheet As Object = Nothing
        Dim szData As String = ""
        Dim szMoto As String = ""
        Dim szItemName As String = ""
        Dim iRow As Long = 0
        Dim iOffsetRow As Integer = 0
        Dim szCol As String = ""

        ' Any exception from here on is caught below and reported with one generic message,
        ' including a missing sheet or a failed late-bound call. Cells written before the failure
        ' stay written.
        Try

            objSheet = objExcel.sheets(szgSheetNameOrg)

            '追加したオートシェイプを削除する
            ModExcel.DeleteAddShape(objSheet)

            objSheet.select()

            '和暦で表示する設定にする
            Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
            culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            ' 現在の日時を取得する
            Dim dtToDay As Date = Now

            ' For 和歌山県 every row moves up by one, so row 11 becomes 10; every other
            ' ModMain.szgTodo value keeps the template rows. The shift holds only until iOffsetRow
            ' is reset before the 民事再生法 dates.
            Select Case ModMain.szgTodo
                Case "和歌山県"
                    iOffsetRow = -1
                Case Else
                    iOffsetRow = 0
            End Select

            '雇用保険
            If ModMain.bgKani = True Then
                szItemName = "P4_雇用保険"
            Else
                szItemName = "koyoHoken"
            End If

            ' getItemData returns the value stored under szItemName in the temp file. The yes/no
            ' style items below all follow this pattern: pick the key by mode, read the value,
            ' convert it with getHokenResult, and write it to BP at a fixed row with font size 11.
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 11 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '健康保険
            If ModMain.bgKani = True Then
                szItemName = "P4_健康保険"
            Else
                szItemName = "kenkoHoken"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 14 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '厚生年金
            If ModMain.bgKani = True Then
                szItemName = "P4_厚生年金"
            Else
                szItemName = "koseNenkin"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 17 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '退職金（中小企業退職金共済制度）
            If ModMain.bgKani = True Then
                szItemName = "P4_退職金共済制度"
            Else
                szItemName = "kentaikyo"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 20 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '退職一時金
            If ModMain.bgKani = True Then
                szItemName = "P4_退職一時金制度"
            Else
                szItemName = "taishokuichiji"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 23 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '法定外労働災害補償保険制度
            If ModMain.bgKani = True Then
                szItemName = "P4_法定外労働災害補償制度"
            Else
                szItemName = "houteigai"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 26 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '経営状況
            iRow = 32 + iOffsetRow

            '営業年数
            If ModMain.bgKani = True Then
                szItemName = "P4_営業年数"
            Else
                szItemName = "eigyoNensu"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(3, " ")

            ' The years value has its commas removed and is left-padded with spaces to three
            ' characters, so "5" becomes "  5". This right-aligns values of any length before
            ' SetStrCol places them from BP.
            ModEtc.SetStrCol(objSheet, szData, "BP", iRow, 0, 3, 4)

            Select Case ModMain.szgTodo
                Case Else
                    szCol = "CN"
            End Select
            ' The first permit date is shown only if isYukoDate accepts it. getWareki with 1 then
            ' turns it into era text whose first two characters are the era name.
            szData = ModExcel.getItemData(TmpFileName, "hatuKyoka")

            If ModExcel.isYukoDate(szData) = True Then


                szData = ModDateCommon.getWareki(szData, 1)

                ' Bands 0, 1 and 2 of CN32:CQ32 are treated as 昭和, 平成 and 令和, and the two bands
                ' that do not match get a double line. For example, a 平成 date strikes bands 0 and
                ' 2. Any other era strikes nothing but still writes the remainder. The range is
                ' fixed at row 32 and does not follow iOffsetRow.
                If szData.Length > 2 Then
                    Select Case szData.Substring(0, 2)
                        Case "昭和"
                            Add二重線Ex(objSheet, "CN32", "CQ32", 1)
                            Add二重線Ex(objSheet, "CN32", "CQ32", 2)
                        Case "平成"
                            Add二重線Ex(objSheet, "CN32", "CQ32", 0)
                            Add二重線Ex(objSheet, "CN32", "CQ32", 2)
                        Case "令和"
                            Add二重線Ex(objSheet, "CN32", "CQ32", 0)
                            Add二重線Ex(objSheet, "CN32", "CQ32", 1)
                    End Select

                    szData = Trim(szData)

                    Select Case ModMain.szgTodo
                        Case Else
                            ' After trimming, everything after the two-character era name goes to
                            ' CS on the same row as the years value.
                            objSheet.Cells(iRow, "CS").value = szData.Substring(2)
                    End Select

                End If
            End If

            Select Case ModMain.szgTodo
                Case Else
                    szCol = "DU"
            End Select
            szData = ModExcel.getItemData(TmpFileName, "kyugyoNen")
            szMoto = ModExcel.getItemData(TmpFileName, "kyugyoTuki")
            If szData.Length > 0 Or szMoto.Length > 0 Then
                objSheet.Cells(iRow, szCol).value = szData & "　年　" & szMoto & "　か月"
            End If
            Select Case ModMain.szgTodo
                Case Else
                    szCol = "FB"
            End Select
            szData = ModExcel.getItemData(TmpFileName, "kyugyoBiko")
            ' The remark is written only when non-empty; an empty value leaves the cell as it was.
            If szData.Length > 0 Then
                objSheet.Cells(iRow, szCol).value = szData
            End If

            iRow = 36 + iOffsetRow
            '民事再生法

            If ModMain.bgKani = True Then
                szItemName = "P4_民事再生法"
            Else
                szItemName = "minjiSaisei"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            Select Case ModMain.szgTodo
                Case Else
                    ' From here on iOffsetRow is 0 for every ModMain.szgTodo. The 民事再生法 dates and
                    ' every row after them therefore use the template rows even for 和歌山県.
                    iOffsetRow = 0
            End Select
            iRow = 36 + iOffsetRow
            Select Case ModMain.szgTodo
                Case Else
                    szCol = "CS"
            End Select
            szData = ModExcel.getItemData(TmpFileName, "minjiSaisei1")

            ' Each of the three 民事再生法 dates is turned into era text first and then checked with
            ' isYukoDate. Text of two characters or fewer is skipped. Otherwise the era name goes
            ' to the left cell (CN, DU, FB) and the rest to the cell in szCol (CS, DZ, FG).
            szData = ModDateCommon.getWareki(szData, 1)

            If ModExcel.isYukoDate(szData) = True AndAlso szData.Length > 2 Then
                objSheet.Cells(iRow, "CN").value = szData.Substring(0, 2)
                szData = Trim(szData)
                objSheet.Cells(iRow, szCol).value = szData.Substring(2)
            End If

            Select Case ModMain.szgTodo
                Case Else
                    szCol = "DZ"
            End Select
            szData = ModExcel.getItemData(TmpFileName, "minjiSaisei2")

            szData = ModDateCommon.getWareki(szData, 1)

            If ModExcel.isYukoDate(szData) = True AndAlso szData.Length > 2 Then
                objSheet.Cells(iRow, "DU").value = szData.Substring(0, 2)
                szData = Trim(szData)
                objSheet.Cells(iRow, szCol).value = szData.Substring(2)
            End If

            Select Case ModMain.szgTodo
                Case Else
                    szCol = "FG"
            End Select
            szData = ModExcel.getItemData(TmpFileName, "minjiSaisei3")

            szData = ModDateCommon.getWareki(szData, 1)

            If ModExcel.isYukoDate(szData) = True AndAlso szData.Length > 2 Then
                objSheet.Cells(iRow, "FB").value = szData.Substring(0, 2)
                szData = Trim(szData)
                objSheet.Cells(iRow, szCol).value = szData.Substring(2)
            End If

            '防災協定
            If ModMain.bgKani = True Then
                szItemName = "P4_防災協定有無"
            Else
                szItemName = "bosai"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 42 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '営業停止

            If ModMain.bgKani = True Then
                szItemName = "P4_営業停止"
            Else
                szItemName = "eigyoTeisi"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 48 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '指示処分
            If ModMain.bgKani = True Then
                szItemName = "P4_指示処分"
            Else
                szItemName = "sijiShobun"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 51 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '監査受審状況

            If ModMain.bgKani = True Then
                szItemName = "P4_監査受審状況"
            Else
                szItemName = "kansa"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 57 + iOffsetRow
            ' The audit status is converted with getKansaResult rather than getHokenResult.
            objSheet.Cells(iRow, "BP").value = ModEtc.getKansaResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '・一級経理事務士の資格を有する職員を雇用している
            If ModMain.bgKani = True Then
                szItemName = "P4_一級経理事務士"
            Else
                szItemName = "konin"
            End If
            iRow = 60 + iOffsetRow
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(4, " ")

            ' Staff counts are padded to four characters, so "12" becomes "  12", before
            ' SetStrColNinzu writes them from BP.
            ModEtc.SetStrColNinzu(objSheet, szData, "BP", iRow)

            '・二級経理事務士の資格を有する職員を雇用している
            If ModMain.bgKani = True Then
                szItemName = "P4_二級経理事務士"
            Else
                szItemName = "nikyu"
            End If

            iRow = 63 + iOffsetRow
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(4, " ")
            ModEtc.SetStrColNinzu(objSheet, szData, "BP", iRow)

            '国土交通大臣または各都道府県知事の指定する研究機関等に研究開発を委託した額

            iRow = 70 + iOffsetRow

            If ModMain.bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuHekin"
            End If

            ' Amounts are stripped of commas and padded to ten characters. For example, "1,234"
            ' becomes six spaces plus "1234", the width SetStrColKingaku expects.
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(10, " ")

            '和歌山県のみ行をかえて同じデータを記載する
            Select Case ModMain.szgTodo
                Case "和歌山県"
                    ' Both branches write to row 70, because iOffsetRow is already 0 at this
                    ' point.
                    SetStrColKingaku(objSheet, szData, "BP", 70)
                Case Else
                    SetStrColKingaku(objSheet, szData, "BP", iRow)
            End Select

            ' In simplified mode the same P4_研究開発費 value fills all three amount areas (BP, DR and
            ' FF). Only the romanized keys give three separate values.
            If ModMain.bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuKijyun"
            End If
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(10, " ")
            Select Case ModMain.szgTodo
                Case Else
                    ' DR and FF take the ten-character value through SetStrCol rather than the
                    ' grouped layout of SetStrColKingaku.
                    ModEtc.SetStrCol(objSheet, szData, "DR", iRow, 0, 10, 3)
            End Select

            If ModMain.bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuPre"
            End If
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(10, " ")
            Select Case ModMain.szgTodo
                Case Else
                    ModEtc.SetStrCol(objSheet, szData, "FF", iRow, 0, 10, 3)
            End Select

            '建設機械台数
            iRow = 77 + iOffsetRow

            If ModMain.bgKani = True Then
                szItemName = "P4_建設機械台数"
            Else
                szItemName = "kikai"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            'カンマを取り除く
            szData = szData.Replace(",", "")

            '桁数を揃える
            szData = szData.PadLeft(3, " ")

            ' The machine count uses the same three-character padding and placement as the years
            ' value.
            ModEtc.SetStrCol(objSheet, szData, "BP", iRow, 0, 3, 4)

            '品質確保
            iRow = 83 + iOffsetRow

            'ISO9001取得

            If ModMain.bgKani = True Then
                szItemName = "P4_ISO9001"
            Else
                szItemName = "iso9001"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            'ISO14001取得

            If ModMain.bgKani = True Then
                szItemName = "P4_ISO14001"
            Else
                szItemName = "iso14001"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            iRow = 86 + iOffsetRow
            objSheet.Cells(iRow, "BP").value = ModEtc.getHokenResult(szData)
            objSheet.Cells(iRow, "BP").font.size = 11

            '若年技術職員の継続的育成
            If ModMain.bgKani = True Then
                szItemName = "P4_若年技術職員継続的育成"
            Else
                szItemName = "jyakunenkeizoku"
            End If

            iRow = 92 + iOffsetRow
            szData = ModExcel.getItemData(TmpFileName, szItemName)

            ' The 若年 results are converted with getJyakunenResult. The underline is removed from
            ' this cell and from each count and ratio cell below.
            objSheet.Cells(iRow, "BP").value = ModEtc.getJyakunenResult(szData)
            objSheet.Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
            '■2019/12/18 下に入力フォームが配置された時、サイズを合わせるため追加
            objSheet.Cells(iRow, "BP").font.size = 11

            ' I1, I2 and I3 hold staff counts A, B and C as integers for the ratio calculation. A
            ' non-numeric or empty value leaves the count at 0, while the raw text is still
            ' written to the sheet.
            Dim I1 As Integer = 0
            Dim I2 As Integer = 0
            Dim I3 As Integer = 0

            '技術職員数A
            If ModMain.bgKani = True Then
                szItemName = "P4_技術職員数A"
            Else
                szItemName = "jyakunenA"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            '数値なら整数変換
            If IsNumeric(szData) = True Then
                I1 = CInt(szData)
            End If

            ' Setting the cell format to text ("@") before writing keeps Excel from converting the
            ' value, so the file's text appears as is.
            objSheet.Range("CW" & iRow).NumberFormatLocal = "@" '文字列をセット
            objSheet.Cells(iRow, "CW").value = szData

            objSheet.Range("CW" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す

            '技術職員数B
            If ModMain.bgKani = True Then
                szItemName = "P4_技術職員数B"
            Else
                szItemName = "jyakunenB"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            '数値なら整数変換
            If IsNumeric(szData) = True Then
                I2 = CInt(szData)
            End If
            Select Case ModMain.szgTodo
                Case Else
                    objSheet.Range("ED" & iRow).NumberFormatLocal = "@" '文字列をセット
                    objSheet.Cells(iRow, "ED").value = szData

                    objSheet.Range("ED" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
            End Select

            '技術者数Bの技術職員に対する割合
            If ModMain.bgKani = True Then
                szItemName = "P4_JYAKUNENBA"
            Else
                szItemName = "jyakunenBA"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            ' When the file gives no ratio and A is positive, B is expressed as a percentage of A,
            ' truncated to one decimal. For example, B=3 and A=7 give 3/7*1000 = 428.57, floored
            ' to 428, then divided by 10 to give 42.8. With A = 0 the division is skipped and the
            ' empty string is written. The Double can go into a String variable because Option
            ' Strict Off allows it.
            If szData.Length = 0 And I1 > 0 Then
                szData = Math.Floor((I2 / I1 * 1000)) / 10
                szData = ModString.dispNumKeta(szData, 1)
            End If

            Select Case ModMain.szgTodo
                Case Else
                    objSheet.Range("FK" & iRow).NumberFormatLocal = "@" '文字列をセット
                    objSheet.Cells(iRow, "FK").value = szData

                    objSheet.Range("FK" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
            End Select

            '新規の技術職員
            iRow = 96 + iOffsetRow

            If ModMain.bgKani = True Then
                szItemName = "P4_新規若年技術職員育成"
            Else
                szItemName = "jyakunensinki"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            objSheet.Cells(iRow, "BP").value = ModEtc.getJyakunenResult(szData)
            objSheet.Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
            objSheet.Cells(iRow, "BP").font.size = 11

            ' 技術職員数C
            If ModMain.bgKani = True Then
                szItemName = "P4_技術職員数C"
            Else
                szItemName = "jyakunenC"

            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            '数値なら整数変換
            If IsNumeric(szData) = True Then
                I3 = CInt(szData)
            End If

            Select Case ModMain.szgTodo
                Case Else
                    objSheet.Range("ED" & iRow).NumberFormatLocal = "@" '文字列をセット
                    objSheet.Cells(iRow, "ED").value = szData
                    objSheet.Range("ED" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
            End Select

            If ModMain.bgKani = True Then
                szItemName = "P4_JYAKUNENCA"
            Else
                szItemName = "jyakunenCA"
            End If

            szData = ModExcel.getItemData(TmpFileName, szItemName)

            ' The C ratio also divides by A (I1), not by B. For example, C=1 and A=4 give 25.
            If szData.Length = 0 And I1 > 0 Then
                szData = Math.Floor((I3 / I1 * 1000)) / 10
                szData = ModString.dispNumKeta(szData, 1)
            End If

            Select Case ModMain.szgTodo
                Case Else
                    objSheet.Range("FK" & iRow).NumberFormatLocal = "@" '文字列をセット
                    objSheet.Cells(iRow, "FK").value = szData
                    objSheet.Range("FK" & iRow).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
            End Select

            ' The sheet is activated and Excel made visible only at the end and only on request.
            ' Otherwise Excel's visibility is left untouched.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Writes exactly ten characters of szStr, one per cell, starting at szCol and moving right by
    ''' the offset j passed to ModExcel.GetSzCol. After characters 0, 3 and 6 the step is 5,
    ''' otherwise 4. That gives offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39, so the digits fall
    ''' into groups of 1, 3, 3 and 3. The loop reads indexes 0 to 9 whatever the length, so callers
    ''' pad to ten characters first.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim wOneMoji As String = ""
        Dim wColNo As String = ""
        Dim j As Integer = 0

        ' An empty string writes nothing and leaves the cells as they were.
        If szStr.Length = 0 Then Exit Sub
        With sheet
            j = 0
            i = 0
            Do
                If szStr.Length >= i Then
                    wOneMoji = szStr.Substring(i, 1)
                Else
                    wOneMoji = ""
                End If

                wColNo = ModExcel.GetSzCol(szCol, j)

                .cells(iRow, wColNo).Value = wOneMoji
                .cells(iRow, wColNo).Font.Underline = xlUnderlineStyleNone     ' 下線を消す
                .Cells(iRow, wColNo).font.size = 11

                Select Case i
                    Case 0, 3, 6
                        j += 5
                    Case Else
                        j += 4
                End Select

                i = i + 1
            Loop Until (i > 9)
        End With
    End Sub

    ''' <summary>
    ''' Draws a double line across a band running from the left edge of szRange1 to the right edge
    ''' of szRange2. The band height H is two thirds of szRange1's height. iOffset 0, 1 or 2 moves
    ''' the band down by 0, H or 2H, and any other value is treated like 0. The two lines sit 2
    ''' points above and below the band's middle. For example, a height of 18 gives H = 12, and
    ''' offset 1 puts the lines at top+16 and top+20.
    ''' </summary>
    Private Sub Add二重線Ex(ByRef sheet As Object, _
                          ByVal szRange1 As String, ByVal szRange2 As String, ByVal iOffset As Long)

        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0
        Dim w As Integer = 0
        Dim H As Integer = 0

        Dim y2wari3 As Integer = 0
        Dim y2wari33 As Integer = 0

        With sheet

            x1 = .range(szRange1).Left
            y1 = .range(szRange1).Top

            w = .range(szRange2).Left + .range(szRange2).Width - x1
            ' H is an Integer, so a fractional two-thirds height is rounded before it is used for
            ' the offsets.
            H = .range(szRange1).Height * 2 / 3

        End With
        Select Case iOffset
            Case 0
            Case 1
                y1 = y1 + H
            Case 2
                y1 = y1 + (H * 2)
        End Select

        x2 = x1 + w

        '3分割して 2/3 の部分と 1 / 3の部分にそれぞれ下線をつける
        y2wari3 = CInt(y1 + H / 2 - 2)
        y2wari33 = CInt(y1 + H / 2 + 2)

        Call drawLineExe(sheet, x1, y2wari3, x2, y2wari3)
        Call drawLineExe(sheet, x1, y2wari33, x2, y2wari33)

    End Sub

    ''' <summary>
    ''' Adds a black line shape only when ModMain.bgPrintImage is true; otherwise nothing is drawn
    ''' and the counter is unchanged.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

        If ModMain.bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' The shape is named "KCSHAPE" plus the next value of ModMain.igKousinShpNum, and
                ' the counter is then incremented so successive shapes get increasing numbers.
                ' Trim removes the leading space that Str puts before a positive number.
                .Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1))

                .Line.Visible = True

            End With
            ModMain.igKousinShpNum = ModMain.igKousinShpNum + 1
        End If
    End Sub

End Module
