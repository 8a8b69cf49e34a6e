' Fills the "other review items" sheet of an Excel workbook the caller has already opened, reading
' each value by key from a temporary text file through ModExcel.getItemData. The main routine
' first picks the target sheet name from the bureau type in igSeibikyoku and the region or
' prefecture in szgTodo, and hands the whole job to other routines for a few prefectures. It then
' writes the values row by row, shifting rows by iDisp for layouts that differ. Multi-digit
' numbers go one character per cell through the SetStrCol* helpers. Unused era names are struck
' out by Add二重線, which draws through drawLineExe and the shared shape counter igKousinShpNum.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal

Module ModEtcR0501nagasaki


    ''' <summary>
    ''' Module-level and reset to this initial value at the start of each call, so a region or
    ''' prefecture that matches no case below keeps it.
    ''' </summary>
    Private szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"


    '2018/10/17
    Public Sub FenvovexEtcExOutR0501Nagasaki(ByRef objExcel As Object, ByVal bVisible As Boolean)

        szgSheetNameOrg = "様式第二十五号の十一・別紙三"
        If igSeibikyoku = SEIBIKYOKU_KKS Then
            szgSheetNameOrg = "別紙三"
        ElseIf igSeibikyoku = SEIBIKYOKU_CHIHO Then
            '東京は書き方が異なる。
            Select Case szgTodo
                ' Kanto assigns the same name as the default, so leaving this case out would give
                ' the same sheet.
                Case "関東地方"
                    szgSheetNameOrg = "様式第二十五号の十一・別紙三"
                Case "北海道地方", "近畿地方", "四国地方"
                    szgSheetNameOrg = "その他の審査項目"
                Case "中部地方"
                    szgSheetNameOrg = "別紙三　その他の審査項目"
                Case "中国地方"
                    szgSheetNameOrg = "改正後"
                Case "九州地方"
                    szgSheetNameOrg = "別紙3"
            End Select
        ElseIf igSeibikyoku = SEIBIKYOKU_TODO Then
            ' For Hokkaido, Tochigi, Nagano, Tokushima and Saga, another routine receives the same
            ' objExcel and bVisible and this routine returns at once. None of the later work runs
            ' for them, including the temp-file check.
            Select Case szgTodo
                '国土交通省
                'H27横断
                Case "北海道"
                    Call ModEtcH27Hokkaido.FenvovexEtcExOutH27Hokkaido(objExcel, bVisible)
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
                Case "富山県" : szgSheetNameOrg = "別紙三"
                Case "福井県", "東京都", "神奈川県" : szgSheetNameOrg = "その他の審査項目（社会性等）"
                Case "山形県", "愛知県", "山口県" : szgSheetNameOrg = "別紙三"
                Case "福島県", "青森県", "岩手県", "新潟県", "石川県", "静岡県" : szgSheetNameOrg = "その他の審査項目"
                Case "宮城県", "群馬県", "埼玉県", "千葉県", "秋田県", "茨城県", "山梨県", "岐阜県", "大阪府", _
                     "三重県", "岡山県", "愛媛県", "大分県", "滋賀県", "島根県", "高知県", "奈良県"
                    szgSheetNameOrg = "改正後"
                Case "広島県" : szgSheetNameOrg = "2004"
                Case "和歌山県" : szgSheetNameOrg = "別紙3_社会性等"
                Case "鳥取県" : szgSheetNameOrg = "20004帳票"
                Case "沖縄県" : szgSheetNameOrg = "その他審査項目"
                Case "京都府" : szgSheetNameOrg = "（別紙三）その他審査項目 （R2.10.1～）"
                Case "兵庫県" : szgSheetNameOrg = "その他の審査項目（別紙３）"
                Case "福岡県" : szgSheetNameOrg = "その他の審査項目　別紙三"
                Case "香川県" : szgSheetNameOrg = "（別紙3）その他の審査項目"
                Case "宮崎県" : szgSheetNameOrg = "R5.1.1改正"
                Case "佐賀県"
                    Call FenvovexEtcExOutSage(objExcel, bVisible)
                    Exit Sub
                ' The trailing space is part of the name that objExcel.sheets looks up, so it has
                ' to match the workbook tab exactly. If no tab matches, the Catch message is
                ' shown.
                Case "長崎県" : szgSheetNameOrg = "改正後 "
                Case "鹿児島県" : szgSheetNameOrg = "その他の審査項目"
            End Select
        End If

        ' Builds the one file path that every getItemData call below reads: the temp folder, a
        ' separator, then the fixed file name.
        Dim szFilePath As String = GetTmpFolder()
        AppendBackslash(szFilePath)
        szFilePath &= "tempSjis.txt"

        ' When the file is not found, the user gets a message and the workbook is left untouched.
        If System.IO.File.Exists(szFilePath) = False Then
            MsgBox("ファイルがありません（" & szFilePath & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szItemData As String = ""
        Dim szItemData2 As String = ""
        Dim szKey As String = ""
        Dim gyo As Long = 0

        ' iDisp is a row offset added to every row number below. Shizuoka starts at 1, so its
        ' employment insurance row becomes 11 + 1 = 12 instead of 11.
        Dim iDisp As Integer = 0

        Select Case szgTodo
            Case "静岡県"
                iDisp = 1
        End Select


        ' Every workbook access sits inside this Try. A failing COM call, such as a sheet name
        ' that matches no tab, ends in one generic message, and any cells already written stay
        ' written.
        Try

            sheet = objExcel.sheets(szgSheetNameOrg)
            ' Runs before any line shape is added further down, so the shapes drawn by this call
            ' are added after it.
            DeleteAddShape(sheet)

            sheet.select()

            Dim newCultureInfo As CultureInfo = New CultureInfo("ja-JP", True)
            newCultureInfo.DateTimeFormat.Calendar = New JapaneseCalendar() '日付解釈、カレンダーの設定

            Dim today As DateTime = Now


            ' Only these four prefectures get the company name, each at its own cell. The other
            ' forms receive no name from this routine.
            Select Case szgTodo
                Case "千葉県"

                    '２年連続で事業者情報が消えている（千葉）
                    sheet.Cells(111, "EZ") = szgCorp  '事業者名

                Case "静岡県"

                    ' The merge comes before the write so that the name spans EP through GM in row
                    ' 7.
                    sheet.Range("EP7:GM7").MergeCells = True
                    sheet.Cells(7, "EP") = szgCorp  '事業者名

                Case "三重県"

                    sheet.Cells(4, "DZ") = "申請者 " & szgCorp  '事業者名

                Case "広島県"

                    sheet.Cells(6, "EO") = szgCorp  '事業者名

            End Select

            ' bgKani chooses between two key spellings for the same item. The same pattern repeats
            ' for most items below, while a few keys such as woman, CPDtani and hatuKyoka have one
            ' spelling only.
            If bgKani Then
                szKey = "P4_雇用保険"
            Else
                szKey = "koyoHoken"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)

            ' The six insurance and retirement items sit three rows apart: 11, 14, 17, 20, 23 and
            ' 26, each plus iDisp.
            gyo = 11 + iDisp  '雇用保険の開始行  12 13
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_健康保険"
            Else
                szKey = "kenkoHoken"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)

            gyo = 14 + iDisp  '健康保険の開始行
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_厚生年金"
            Else
                szKey = "koseNenkin"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)

            gyo = 17 + iDisp  '厚生年金の開始行
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_退職金共済制度"
            Else
                szKey = "kentaikyo"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)

            gyo = 20 + iDisp '退職金共済制度
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_退職一時金制度"
            Else
                szKey = "taishokuichiji"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)

            gyo = 23 + iDisp '退職一時金
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_法定外労働災害補償制度"
            Else
                szKey = "houteigai"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)

            gyo = 26 + iDisp '法定外労災補償保険制度  
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            Select Case szgTodo
                ' Ibaraki moves the youth section up one row, to rows 29 and 33. Shizuoka keeps
                ' its offset of 1 and uses rows 31 and 35.
                Case "茨城県" : iDisp = -1
            End Select

            gyo = 30 + iDisp  '若年技術職員継続的育成
            If bgKani Then
                szKey = "P4_若年技術職員継続的育成"
            Else
                szKey = "jyakunenkeizoku"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            sheet.Cells(gyo, "BQ") = getJyakunenResult(szItemData)
            ' This clears any underline the template cell carries.
            sheet.Range("BQ" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(gyo, "BQ").font.size = 11

            ' Kei1 to Kei3 hold the staff counts A, B and C as integers for the ratio fallback
            ' below. A value that is not numeric leaves its counter at 0.
            Dim Kei1 As Integer = 0
            Dim Kei2 As Integer = 0
            Dim Kei3 As Integer = 0

            If bgKani Then
                szKey = "P4_技術職員数A"
            Else
                szKey = "jyakunenA"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If IsNumeric(szItemData) Then
                Kei1 = CInt(szItemData)
            End If

            ' The text format is set before the value is written, so Excel stores the string as
            ' given and does not convert it to a number.
            sheet.Range("CX" & CStr(gyo)).NumberFormatLocal = "@"
            sheet.Cells(gyo, "CX") = szItemData
            sheet.Range("CX" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone


            If bgKani Then
                szKey = "P4_技術職員数B"
            Else
                szKey = "jyakunenB"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If IsNumeric(szItemData) Then
                Kei2 = CInt(szItemData)
            End If

            sheet.Range("EE" & CStr(gyo)).NumberFormatLocal = "@"
            sheet.Cells(gyo, "EE") = szItemData
            sheet.Range("EE" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szKey = "P4_JYAKUNENBA"
            Else
                szKey = "jyakunenBA"
            End If
            szItemData = ModExcel.getItemData(szFilePath, szKey)

            ' The ratio is computed only when the file gives none and A is above zero, which
            ' avoids dividing by zero. It is a percentage cut down to one decimal: B = 2 and A = 7
            ' give 2 / 7 * 1000 = 285.7, floored to 285, then 28.5. When A is 0, the empty value
            ' is written as it is.
            If szItemData.Length = 0 And Kei1 > 0 Then
                szItemData = CStr(Math.Floor(Kei2 / Kei1 * 1000) / 10)
                szItemData = dispNumKeta(szItemData, 1)
            End If

            sheet.Range("FL" & CStr(gyo)).NumberFormatLocal = "@"
            sheet.Cells(gyo, "FL") = szItemData
            sheet.Range("FL" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone


            gyo = 34 + iDisp  '新規若年技術職員育成
            If bgKani Then
                szKey = "P4_新規若年技術職員育成"
            Else
                szKey = "jyakunensinki"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            sheet.Cells(gyo, "BQ") = getJyakunenResult(szItemData)
            sheet.Range("BQ" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_技術職員数C"
            Else
                szKey = "jyakunenC"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If IsNumeric(szItemData) Then
                Kei3 = CInt(szItemData)
            End If

            sheet.Range("EE" & CStr(gyo)).NumberFormatLocal = "@"
            sheet.Cells(gyo, "EE") = szItemData
            sheet.Range("EE" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szKey = "P4_JYAKUNENCA"
            Else
                szKey = "jyakunenCA"
            End If
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            ' Same fallback for C, also over A. For example, C = 3 and A = 8 give 3 / 8 * 1000 =
            ' 375, then 37.5.
            If szItemData.Length = 0 And Kei1 > 0 Then
                szItemData = CStr(Math.Floor(Kei3 / Kei1 * 1000) / 10)
                szItemData = dispNumKeta(szItemData, 1)
            End If


            '少数点以下 文字印字
            sheet.Range("FL" & CStr(gyo)).NumberFormatLocal = "@"
            sheet.Cells(gyo, "FL") = szItemData
            sheet.Range("FL" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone


            ' The CPD rows are written only for Ibaraki, Aichi, Nagasaki and Kagoshima. Each of
            ' these resets iDisp to 0. Ibaraki uses rows 36 and 39; the others use rows 38 and 42,
            ' with columns that differ by form.
            Select Case szgTodo
                Case "茨城県"
                    iDisp = 0

                    gyo = 36 + iDisp  'CPD行
                    szKey = "CPDtani"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    ' Commas are removed, then the value is padded on the left to the field width,
                    ' so the digits fill the rightmost cells. For example, "1,234" becomes "1234"
                    ' and then "    1234" across 8 cells from BQ.
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " "c)
                    SetStrColNum(sheet, szItemData, "BQ", gyo, 8)

                    szKey = "CPDeng"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "EG", gyo, 6)


                    gyo = 39 + iDisp  'CPD実績行
                    szKey = "CPDginokoujyo"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "BQ", gyo, 6)
                    szKey = "CPDginonum"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "DM", gyo, 6)

                    szKey = "CPDkojyo"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "FM", gyo, 6)


                Case "愛知県"

                    iDisp = 0

                    'CPD行
                    gyo = 38 + iDisp
                    szKey = "CPDtani"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " "c)
                    SetStrColNum(sheet, szItemData, "BQ", gyo, 8)


                    gyo = 38 + iDisp
                    szKey = "CPDeng"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "EG", gyo, 6)

                    'CPD実績行
                    gyo = 42 + iDisp
                    szKey = "CPDginokoujyo"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "BQ", gyo, 6)

                    szKey = "CPDginonum"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "DO", gyo, 6)

                    szKey = "CPDkojyo"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "FK", gyo, 6)

                ' Nagasaki and Kagoshima share one layout. It differs from Aichi's only in the EM,
                ' DM and FN columns.
                Case "長崎県", "鹿児島県"

                    iDisp = 0

                    'CPD行
                    gyo = 38 + iDisp
                    szKey = "CPDtani"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " "c)
                    SetStrColNum(sheet, szItemData, "BQ", gyo, 8)


                    gyo = 38 + iDisp
                    szKey = "CPDeng"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "EM", gyo, 6)

                    'CPD実績行
                    gyo = 42 + iDisp
                    szKey = "CPDginokoujyo"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "BQ", gyo, 6)

                    szKey = "CPDginonum"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "DM", gyo, 6)

                    szKey = "CPDkojyo"
                    szItemData = ModExcel.getItemData(szFilePath, szKey)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " "c)
                    SetStrColNum(sheet, szItemData, "FN", gyo, 6)

            End Select

            ' Ibaraki's block from this point starts three rows higher: the women item goes to row
            ' 42 instead of 45. Shizuoka still carries 1 here, while the prefectures with CPD rows
            ' now carry 0.
            Select Case szgTodo
                Case "茨城県" : iDisp = -3
            End Select

            gyo = 45 + iDisp  '女性

            szKey = "woman"
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            ' Only the first character of the stored value is written. The same truncation applies
            ' to the next three items and to the eco21 and ISO items.
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Range("BQ" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(gyo, "BQ").font.size = 11

            gyo = 48 + iDisp

            szKey = "jisedai"
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Range("BQ" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(gyo, "BQ").font.size = 11

            gyo = 51 + iDisp

            szKey = "seishonen"
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Range("BQ" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(gyo, "BQ").font.size = 11


            gyo = 54 + iDisp  '国家的資格を持っている者（ＣＣＵＳ）

            szKey = "ccus"
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Range("BQ" & CStr(gyo)).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(gyo, "BQ").font.size = 11


            ' The years-of-business figure is right-aligned in three character places. The
            ' first-permit date and the suspension fields below reuse this same row.
            gyo = 60 + iDisp  '営業年数 15　16
            If bgKani Then
                szKey = "P4_営業年数"
            Else
                szKey = "eigyoNensu"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " "c)
            SetStrCol(sheet, szItemData, "BQ", gyo, 0, 3, 4)


            ' For these four prefectures, Add二重線 treats the row as 1.5 times the cell height when
            ' it places the strike lines.
            Dim bPiriod As Boolean = False
            Select Case szgTodo
                Case "千葉県", "新潟県", "静岡県", "沖縄県"
                    bPiriod = True
            End Select

            ' The permit date is checked for validity first and only then converted to a
            ' Japanese-era string. The era name is read from its first two characters.
            szItemData = ModExcel.getItemData(szFilePath, "hatuKyoka")
            If ModExcel.isYukoDate(szItemData) Then
                szItemData = ModDateCommon.getWareki(szItemData, 1)
                If szItemData.Length > 2 Then
                    Select Case szgTodo
                        Case "山形県"
                            '空白をいれない
                        Case Else
                            ' The CO:CS range holds three stacked era positions, 0, 1 and 2. The
                            ' era found keeps its own position unmarked: Showa is 0, Heisei is 1
                            ' and Reiwa is 2. The other two positions get a double strike, and the
                            ' era text is removed before the date goes to CT. Yamagata skips this
                            ' step, so its date keeps the era prefix and gets no lines.
                            Select Case szItemData.Substring(0, 2)
                                Case "昭和"
                                    Add二重線(sheet, "CO" & CStr(gyo), "CS" & CStr(gyo), 1, bPiriod)
                                    Add二重線(sheet, "CO" & CStr(gyo), "CS" & CStr(gyo), 2, bPiriod)
                                    szItemData = szItemData.Replace("昭和", "")
                                Case "平成"
                                    Add二重線(sheet, "CO" & CStr(gyo), "CS" & CStr(gyo), 0, bPiriod)
                                    Add二重線(sheet, "CO" & CStr(gyo), "CS" & CStr(gyo), 2, bPiriod)
                                    szItemData = szItemData.Replace("平成", "")
                                Case "令和"
                                    Add二重線(sheet, "CO" & CStr(gyo), "CS" & CStr(gyo), 0, bPiriod)
                                    Add二重線(sheet, "CO" & CStr(gyo), "CS" & CStr(gyo), 1, bPiriod)
                                    szItemData = szItemData.Replace("令和", "")
                            End Select
                    End Select

                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(gyo, "CT") = szItemData 'セット '初年度
                    End Select
                End If
            End If

            szItemData = ModExcel.getItemData(szFilePath, "kyugyoNen")  '休業経験年
            szItemData2 = ModExcel.getItemData(szFilePath, "kyugyoTuki")  '休業経験月
            If szItemData.Length > 0 Or szItemData2.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        sheet.Cells(gyo, "DV") = szItemData & "　年　" & szItemData2 & "　か月"
                End Select
            End If

            szItemData = ModExcel.getItemData(szFilePath, "kyugyoBiko")  '休業経験備考
            If szItemData.Length > 0 Then
                sheet.Cells(gyo, "FC") = szItemData
            End If


            gyo = 64 + iDisp   '民事再生法  11 12 70
            If bgKani Then
                szKey = "P4_民事再生法"
            Else
                szKey = "minjiSaisei"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            ' In these three date fields the conversion runs before the validity check, so
            ' isYukoDate receives the era-formatted text. Only the Heisei and Reiwa prefixes are
            ' removed, and no strike lines are drawn. The three dates go to CT, EA and FH on the
            ' same row.
            szItemData = ModExcel.getItemData(szFilePath, "minjiSaisei1") '　　年　　月日　
            szItemData = ModDateCommon.getWareki(szItemData, 1)
            If ModExcel.isYukoDate(szItemData) Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成"
                            szItemData = szItemData.Replace("平成", "")
                        Case "令和"
                            szItemData = szItemData.Replace("令和", "")
                    End Select

                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(gyo, "CT") = szItemData '　　年　　月日　
                    End Select
                End If
            End If

            szItemData = ModExcel.getItemData(szFilePath, "minjiSaisei2") '　　年　　月日　
            szItemData = ModDateCommon.getWareki(szItemData, 1)
            If ModExcel.isYukoDate(szItemData) Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成"
                            szItemData = szItemData.Replace("平成", "")
                        Case "令和"
                            szItemData = szItemData.Replace("令和", "")
                    End Select

                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(gyo, "EA") = szItemData '　　年　　月日　
                    End Select
                End If
            End If

            szItemData = ModExcel.getItemData(szFilePath, "minjiSaisei3") '　　年　　月日　
            szItemData = ModDateCommon.getWareki(szItemData, 1)
            If ModExcel.isYukoDate(szItemData) Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成"
                            szItemData = szItemData.Replace("平成", "")
                        Case "令和"
                            szItemData = szItemData.Replace("令和", "")
                    End Select

                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(gyo, "FH") = szItemData '　　年　　月日　
                    End Select
                End If
            End If


            If bgKani Then
                szKey = "P4_防災協定有無"
            Else
                szKey = "bosai"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            gyo = 70 + iDisp  '防災協定
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_営業停止"
            Else
                szKey = "eigyoTeisi"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            gyo = 76 + iDisp  '営業停止
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_指示処分"
            Else
                szKey = "sijiShobun"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            gyo = 79 + iDisp  '指示処分
            sheet.Cells(gyo, "BQ") = getHokenResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_監査受審状況"
            Else
                szKey = "kansa"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            gyo = 85 + iDisp  '監査受審状況
            sheet.Cells(gyo, "BQ") = getKansaResult(szItemData)
            sheet.Cells(gyo, "BQ").font.size = 11

            If bgKani Then
                szKey = "P4_一級経理事務士"
            Else
                szKey = "konin"
            End If

            gyo = 88 + iDisp  '一級技術検定者
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            ' The count is right-aligned in four places before SetStrColNinzu spreads it over the
            ' row.
            szItemData = szItemData.PadLeft(4, " "c)
            SetStrColNinzu(sheet, szItemData, "BQ", gyo)  '一級技術検定者

            If bgKani Then
                szKey = "P4_二級経理事務士"
            Else
                szKey = "nikyu"
            End If


            gyo = 91 + iDisp  '二級技術検定者
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(4, " "c)
            SetStrColNinzu(sheet, szItemData, "BQ", gyo) '二級技術検定者

            gyo = 98 + iDisp '研究開発費
            ' Three amounts share this row, at BQ, DS and FG. In bgKani mode all three read the
            ' same key, so the same figure appears three times.
            If bgKani Then
                szKey = "P4_研究開発費"
            Else
                szKey = "kenkyuHekin"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " "c)
            SetStrColKingaku(sheet, szItemData, "BQ", gyo)

            If bgKani Then
                szKey = "P4_研究開発費"
            Else
                szKey = "kenkyuKijyun"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " "c)
            SetStrCol(sheet, szItemData, "DS", gyo, 0, 10, 3)


            If bgKani Then
                szKey = "P4_研究開発費"
            Else
                szKey = "kenkyuPre"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " "c)
            SetStrCol(sheet, szItemData, "FG", gyo, 0, 10, 3)

            gyo = 105 + iDisp '建設機械台数
            If bgKani Then
                szKey = "P4_建設機械台数"
            Else
                szKey = "kikai"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " "c)
            SetStrCol(sheet, szItemData, "BQ", gyo, 0, 3, 4)


            gyo = 111 + iDisp  'eco21
            szKey = "eco21"
            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Cells(gyo, "BQ").font.size = 11


            gyo = 114 + iDisp  'iso9001
            If bgKani Then
                szKey = "P4_ISO9001"
            Else
                szKey = "iso9001"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Cells(gyo, "BQ").font.size = 11

            gyo = 117 + iDisp  'iso14001
            If bgKani Then
                szKey = "P4_ISO14001"
            Else
                szKey = "iso14001"
            End If

            szItemData = ModExcel.getItemData(szFilePath, szKey)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            sheet.Cells(gyo, "BQ") = szItemData
            sheet.Cells(gyo, "BQ").font.size = 11

            ' The sheet is activated and Excel shown only here, after every write has succeeded.
            ' After an exception, neither happens.
            If bVisible Then
                Call sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub
    '罫線追加二重線専用に書き直し
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, ByVal iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)

        ' x2 ends up as the width from the left edge of szRange1 to the right edge of szRange2,
        ' and y2 as szRange1's height. Both are sizes, not end coordinates.
        Dim x1 As Integer = 0  '開始座標
        Dim y1 As Integer = 0  '開始座標
        Dim x2 As Integer = 0  '終了座標
        Dim y2 As Integer = 0
        Dim sx As Integer = 0
        Dim sy As Integer = 0
        Dim ex As Integer = 0
        Dim ey As Integer = 0

        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top
            x2 = .Range(szRange2).Left + .Range(szRange2).Width - x1
            y2 = .Range(szRange1).Height
        End With

        ' The stretched height moves all three strike positions further apart.
        If bNumRow3 Then
            y2 = y2 * 1.5
        End If

        sx = x1
        ex = x1 + x2


        '-- 二重線
        '上のほうに描く
        sy = CInt(y1 + y2 / 2 - 2)
        ' The two lines of a strike are 4 points apart and centred at half the height. Index 1
        ' moves them down by half a height and index 2 by a full height. With top = 100 and height
        ' = 20, index 0 gives 108/112, index 1 gives 118/122 and index 2 gives 128/132. With the
        ' 1.5 factor (height 30), index 0 gives 113/117 and index 2 gives 143/147.
        ey = CInt(y1 + y2 / 2 + 2)

        Select Case iIndex
            Case 1
                sy = CInt(sy + y2 / 2)
                ey = CInt(ey + y2 / 2)

            Case 2
                sy = sy + y2
                ey = ey + y2
        End Select

        ' Two horizontal lines of the same length across the range form the double strike.
        drawLineExe(sheet, sx, sy, ex, sy)
        drawLineExe(sheet, sx, ey, ex, ey)

    End Sub

    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

        ' Shapes are added only when bgPrintImage is set; otherwise the call does nothing. Each
        ' shape is named "KCSHAPE" plus the next value of the shared counter, and Trim drops the
        ' leading space that Str puts before a non-negative number. Shapes drawn one after another
        ' therefore get sequential names.
        If bgPrintImage Then  '画像出力の場合のみ
            Dim myLine As Object
            myLine = sheet.Shapes.AddLine(x1, y1, x2, y2)
            myLine.Line.ForeColor.RGB = RGB(0, 0, 0)
            myLine.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            myLine.Line.Visible = True
            myLine = Nothing
            igKousinShpNum = igKousinShpNum + 1
        End If

    End Sub

    '金額印字
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)   '文字列をセルに設定する

        ' Writes a 10-character amount one character per cell, with GetSzCol turning szCol plus
        ' the offset iWk into each target column.
        Dim i As Integer = 0
        Dim szOneData As String = ""
        Dim szWk As String = ""
        Dim iWk As Integer = 0


        ' An empty string returns at once, leaving the cells as they were.
        If szStr.Length = 0 Then Exit Sub

        With sheet
            iWk = 0

            For i = 0 To 9
                If szStr.Length >= i Then
                    szOneData = szStr.Substring(i, 1)
                Else
                    szOneData = ""
                End If

                szWk = GetSzCol(szCol, iWk)

                .cells(iRow, szWk).Value = szOneData
                .cells(iRow, szWk).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szWk).font.size = 11

                ' The step is 5 columns after characters 0, 3 and 6 and 4 columns elsewhere. The
                ' offsets are therefore 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39: a wider gap after
                ' the first, fourth and seventh digits, where thousands separators fall in a
                ' 10-digit number.
                Select Case i
                    Case 0, 3, 6
                        iWk = iWk + 5
                    Case Else
                        iWk = iWk + 4
                End Select
            Next
        End With

    End Sub

    '数字のみ
    Private Sub SetStrColNum(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long, ByVal iNum As Long)   '文字列をセルに設定する

        ' Same cell-per-character layout as the amount writer, but for any width iNum, with the
        ' wider gaps counted from the right.
        Dim i As Integer = 0
        Dim szOneData As String = ""
        Dim szWk As String = ""
        Dim iWk As Integer = 0


        If szStr.Length = 0 Then Exit Sub

        With sheet
            iWk = 0

            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szOneData = szStr.Substring(i, 1)
                Else
                    szOneData = ""
                End If

                szWk = GetSzCol(szCol, iWk)

                .cells(iRow, szWk).Value = szOneData
                .cells(iRow, szWk).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szWk).font.size = 11

                ' A 5-column step follows a character when 3, 6 or 9 characters remain after it.
                ' For iNum = 6 the offsets are 0, 4, 8, 13, 17 and 21. For iNum = 8 they are 0, 4,
                ' 9, 13, 17, 22, 26 and 30. With iNum = 10 this gives the same positions as
                ' SetStrColKingaku.
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        iWk = iWk + 5
                    Case Else
                        iWk = iWk + 4
                End Select
            Next
        End With

    End Sub

End Module
