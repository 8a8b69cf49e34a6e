' Fills a workbook form with staff records for the prefecture held in szgTodo.
' FenvovexEngMeiboExOutMainH28 copies the template at szgSrcFullPath to szgDstFullPath, opens the
' copy in a late-bound Excel instance and passes it to Keisin技術職員名簿H28ExOut. That routine picks
' the template sheet name for the prefecture and counts the records in the temporary key file
' tempSjis.txt. It clones the sheet once for each 30 records, then writes each record's fields
' into prefecture-specific columns, two rows per person. The module field szgSheetNameOrg is
' shared state: getSheetName derives every page name from it, so it must be set before sheets are
' copied or looked up.
#Region "Imports 宣言"
#End Region

Module ModEngMeiboH28
    ''' <summary>
    ''' Base sheet name of the form. Each Keisin技術職員名簿H28ExOut call overwrites it from szgTodo, and
    ''' getSheetName reads it to name the first page and its copies.
    ''' </summary>
    Private szgSheetNameOrg As String = "技術職員名簿"

    ''' <summary>
    ''' Entry point that prepares a fresh copy of the template and fills it. Each early exit shows a
    ''' message box first, and the source workbook itself is never opened for writing.
    ''' </summary>
    Public Sub FenvovexEngMeiboExOutMainH28()
        ' Without the template there is nothing to copy, so the run stops before the destination
        ' is touched.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        Try
            ' An existing output is replaced only after the user confirms, and Cancel leaves it
            ' untouched. The delete has to come first because File.Copy without the overwrite
            ' argument throws when the target already exists.
            If System.IO.File.Exists(szgDstFullPath) = True Then
                If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                    Exit Sub
                Else
                    System.IO.File.Delete(szgDstFullPath)
                End If
            End If
            ' Only the copy is filled, so the template stays unchanged. Any IO failure in the
            ' delete or the copy, such as the destination being open in Excel, lands in the Catch
            ' below and ends the run.
            System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Catch ex As Exception
            MsgBox("ファイルを書き込めませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End Try


        Try
            Dim oXls As Object
            ' Late binding through CreateObject needs no interop reference; if Excel cannot be
            ' created this throws and the generic message is shown. No save is done in this
            ' module, so the filled copy is left open in this instance.
            oXls = CreateObject("Excel.Application")
            oXls.workbooks.open(szgDstFullPath)
            ' Passing True makes the Excel window visible when filling finishes or fails, so the
            ' user can review the result.
            Keisin技術職員名簿H28ExOut(oXls, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Writes up to 30 records per sheet from the key file into the open workbook objExcel, cloning
    ''' the form sheet as needed. Records are addressed by keys of the form
    ''' r&lt;record&gt;c&lt;field&gt;, and the record number runs on across pages. bVisible decides
    ''' whether Excel is shown at the end, including after an error.
    ''' </summary>
    Public Sub Keisin技術職員名簿H28ExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim szSheet As String
        Dim objSheet As Object
        Dim szFnameSjis As String
        Dim szCell As String
        Dim lngRowIndex As Integer
        Dim iColStep As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iNumSheet As Integer
        Dim iSub As Integer
        Dim dSengetu As Date
        Dim szUnit01 As String
        Dim cultJpCal As System.Globalization.CultureInfo

        ' Chooses the template sheet name per prefecture. These strings must match the template's
        ' tab names exactly, because objExcel.sheets(szSheet) looks the sheet up by name and a
        ' mismatch throws.
        Select Case szgTodo
            Case "千葉県", "愛知県", "山口県"
                szgSheetNameOrg = "別紙二"
            Case "宮城県", "茨城県", "埼玉県", "群馬県", "山梨県", "岡山県", "広島県", "大阪府", "三重県", "滋賀県", "高知県", "愛媛県", "奈良県", "長崎県", "宮崎県", "大分県"
                szgSheetNameOrg = "改正後"
            Case "岐阜県"
                ' The trailing space is part of the sheet name for this prefecture and must stay.
                szgSheetNameOrg = "改正後 "
            Case "京都府"
                szgSheetNameOrg = "（別紙二）技術職員名簿 （R2.10.1～）"
            Case "兵庫県"
                szgSheetNameOrg = "技術職員名簿（別紙２）"
            Case "和歌山県"
                szgSheetNameOrg = "別紙2_技術職員名簿"
            Case "鳥取県"
                szgSheetNameOrg = "20005帳票"
            Case "福岡県"
                szgSheetNameOrg = "技術職員名簿　別紙二"
            Case "香川県"
                szgSheetNameOrg = "（別紙2）技術職員名簿"
            Case "佐賀県"
                szgSheetNameOrg = "技術職員名簿（別紙二）"
            Case "鹿児島県"
                szgSheetNameOrg = "技術職員名簿（新様式）"
            Case Else
                szgSheetNameOrg = "技術職員名簿"
        End Select

        ' Builds the path of tempSjis.txt in the folder that GetTmpFolder returns. This file is
        ' the only data source for every record cell written below.
        szFnameSjis = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"

        ' Missing data aborts before any cell is touched. Excel is still shown when requested, so
        ' the opened copy is not left running hidden.
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            If bVisible = True Then
                objExcel.visible = True
            End If
            Exit Sub
        End If

        szSheet = szgSheetNameOrg
        objSheet = Nothing
        szCell = ""
        lngRowIndex = 0
        iColStep = 0
        i = 0
        j = 0
        iSub = 0
        szUnit01 = ""

        ' A ja-JP culture with the Japanese calendar makes the "gy" format produce the era name
        ' plus the era year. For example, a birth date of 1985-04-01 formats as 昭和60, "MM" gives
        ' 04 and "dd" gives 01.
        cultJpCal = New System.Globalization.CultureInfo("ja-JP", False)
        cultJpCal.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            ' A missing sheet name throws here and falls to the Catch, so no page is filled.
            objSheet = objExcel.sheets(szSheet)
            ' DeleteAddShape runs on the original sheet before any copy is made, so every cloned
            ' page starts from the same prepared state.
            DeleteAddShape(objSheet)
            ' すでに出来ているエクセルの  2枚目以降を作成。必要分を先にコピー
            必要なシート数をコピー(szFnameSjis, objExcel, objSheet, iNumSheet)

            ' One pass per page. j is the zero-based page number, page j holds records j*30 to
            ' j*30+29, and szSheet is advanced through getSheetName at the end of each pass. The
            ' body always runs at least once, so the first page is processed even when iNumSheet
            ' is 0.
            Do
                objSheet = objExcel.sheets(szSheet)
                With objSheet
                    ' The sheet is selected before it is written to. The Select below runs on
                    ' every pass, so for these prefectures szgCorp is written on each page.
                    .select()     ' 選択 / activate
                    Select Case szgTodo
                        ' 1枚目
                        Case "千葉県"
                            .Cells(77, "FD") = szgCorp
                        Case "三重県"
                            .Cells(6, "EP") = "申請者　" & szgCorp
                        Case "広島県"
                            .Cells(9, "ET") = szgCorp
                        Case "長崎県"
                            .Cells(9, "EP") = szgCorp
                    End Select

                    ' The page number j+1 is zero-padded to three digits, so page 2 becomes 002.
                    ' SetStrCol then spreads it one digit per cell on row 8, at offsets 0, 4 and 8
                    ' from the base column.
                    szUnit01 = j + 1
                    szUnit01 = szUnit01.PadLeft(3, "0")
                    Select Case szgTodo
                        ' 二ブロック
                        Case "長野県"
                            SetStrCol(objSheet, szUnit01, "DG", 8, 0, 3, 4)
                            Exit Select
                        Case "近畿地方", "青森県", "宮城県", "福島県", "新潟県", "埼玉県", "岐阜県", "京都府", "大阪府", "石川県", "茨城県", "千葉県", "東京都", "神奈川県", "群馬県", "山梨県", "兵庫県", "和歌山県", "三重県", "滋賀県", "静岡県", "岡山県", "広島県", "山口県", "愛媛県", "奈良県", "高知県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                            SetStrCol(objSheet, szUnit01, "DF", 8, 0, 3, 4)
                            Exit Select
                        Case "徳島県"
                            SetStrCol(objSheet, szUnit01, "DP", 8, 0, 3, 4)
                            Exit Select
                        Case "香川県"
                            SetStrCol(objSheet, szUnit01, "DE", 8, 0, 3, 4)
                            Exit Select
                        Case Else
                            ' 二ブロック
                            SetStrCol(objSheet, szUnit01, "DI", 8, 0, 3, 4)
                            Exit Select
                    End Select    ' ======= ２ブロック =======
                    lngRowIndex = 16        ' １ブロック( r0c1 ～ r29 c 16 ) の書き込み開始行。 16 行目から

                    ' ======================================================================================= ( ループブロック １枚目 左
                    For i = 0 To 29
                        ' Record number across all pages; for example, line i = 5 on page j = 1
                        ' reads keys starting with r35. Rows advance by 2 per record, so the 30
                        ' records occupy rows 16, 18 up to 74.
                        iSub = i + j * 30

                        ' 氏名
                        szCell = "r" & iSub & "c1"
                        ' Each field is read from the key file by getItemData under its own key.
                        ' Where a Length check guards the write, an empty value leaves the
                        ' template cell as it is.
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        ' The name field c1 goes whole into column O, U or N on the record's row,
                        ' depending on the prefecture.
                        Select Case szgTodo
                            Case "長野県"
                                szCell = "O"
                                Exit Select
                            Case "徳島県"
                                szCell = "U"
                                Exit Select
                            Case Else
                                szCell = "N"
                                Exit Select
                        End Select
                        If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01

                        ' 生年月日の年号
                        szCell = "r" & iSub & "c4"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        ' The era field c4 is written whole into a single cell whose column
                        ' depends on the prefecture group.
                        Select Case szgTodo
                            Case "近畿地方", "青森県", "宮城県", "福島県", "茨城県", "東京都", "千葉県", "埼玉県", "神奈川県", "静岡県", "群馬県", "山梨県", "岐阜県", "新潟県", "石川県", "愛知県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "鳥取県", "高知県", "香川県", "愛媛県", "奈良県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                ' R
                                szCell = "R"
                                Exit Select
                            Case "徳島県"
                                ' Y
                                szCell = "Y"
                                Exit Select
                            Case "長野県"
                                szCell = "S"
                                Exit Select
                            Case Else
                                szCell = "O"
                                Exit Select
                        End Select

                        If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01

                        ' 生年月日の年
                        szCell = "r" & iSub & "c5"
                        szUnit01 = getItemData(szFnameSjis, szCell)
                        ' The birth date field c5 is split into three cells: era with year,
                        ' two-digit month and two-digit day. A value that IsDate rejects is
                        ' skipped and those cells keep the template contents. For 北海道 the raw text
                        ' goes to BG with no check at all.
                        Select Case szgTodo
                            Case "北海道"
                                .Cells(lngRowIndex, "BG") = szUnit01
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "京都府", "大阪府", "茨城県", "東京都", "千葉県", "神奈川県", "群馬県", "山梨県", "新潟県", "岐阜県", "石川県", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                If IsDate(szUnit01) = True Then    ' A16 --- 生年月日 を年、月、日。３つに分けて書き込む
                                    Dim dDate生年月日 As Date
                                    dDate生年月日 = CDate(szUnit01)

                                    .Range("BA" & lngRowIndex).orientation = 0        ' 文字列の向き
                                    .Cells(lngRowIndex, "BA") = dDate生年月日.ToString("gy", cultJpCal)
                                    .Cells(lngRowIndex, "BU") = dDate生年月日.ToString("MM", cultJpCal)
                                    .Cells(lngRowIndex, "CG") = dDate生年月日.ToString("dd", cultJpCal)
                                End If
                                Exit Select
                            Case "長野県"
                                If IsDate(szUnit01) = True Then    ' A16 --- 生年月日 を年、月、日。３つに分けて書き込む
                                    Dim dDate生年月日 As Date
                                    dDate生年月日 = CDate(szUnit01)

                                    .Range("BB" & lngRowIndex).orientation = 0        ' 文字列の向き
                                    .Cells(lngRowIndex, "BB") = dDate生年月日.ToString("gy", cultJpCal)
                                    .Cells(lngRowIndex, "BV") = dDate生年月日.ToString("MM", cultJpCal)
                                    .Cells(lngRowIndex, "CH") = dDate生年月日.ToString("dd", cultJpCal)
                                End If
                                Exit Select
                            Case "静岡県"
                                If IsDate(szUnit01) = True Then    ' A16 --- 生年月日 を年、月、日。３つに分けて書き込む
                                    Dim dDate生年月日 As Date
                                    dDate生年月日 = CDate(szUnit01)

                                    .Range("BA" & lngRowIndex).orientation = 0        ' 文字列の向き
                                    .Cells(lngRowIndex, "BA") = dDate生年月日.ToString("gy", cultJpCal)
                                    .Cells(lngRowIndex, "BU") = dDate生年月日.ToString("MM", cultJpCal)
                                    .Cells(lngRowIndex, "CG") = dDate生年月日.ToString("dd", cultJpCal)
                                End If
                                Exit Select
                            Case "徳島県"
                                If IsDate(szUnit01) = True Then    ' A16 --- 生年月日 を年、月、日。３つに分けて書き込む
                                    Dim dDate生年月日 As Date
                                    dDate生年月日 = CDate(szUnit01)

                                    .Cells(lngRowIndex, "BK") = dDate生年月日.ToString("gy", cultJpCal)
                                    .Cells(lngRowIndex, "CE") = dDate生年月日.ToString("MM", cultJpCal)
                                    .Cells(lngRowIndex, "CQ") = dDate生年月日.ToString("dd", cultJpCal)
                                End If
                                Exit Select
                            Case "香川県"
                                If IsDate(szUnit01) = True Then    ' A16 --- 生年月日 を年、月、日。３つに分けて書き込む
                                    Dim dDate生年月日 As Date
                                    dDate生年月日 = CDate(szUnit01)

                                    .Range("BC" & lngRowIndex).orientation = 0        ' 文字列の向き
                                    .Cells(lngRowIndex, "BC") = dDate生年月日.ToString("gy", cultJpCal)
                                    .Cells(lngRowIndex, "BT") = dDate生年月日.ToString("MM", cultJpCal)
                                    .Cells(lngRowIndex, "CF") = dDate生年月日.ToString("dd", cultJpCal)
                                End If

                                Exit Select
                            Case Else
                                If IsDate(szUnit01) = True Then    ' A16 --- 生年月日 を年、月、日。３つに分けて書き込む
                                    Dim dDate生年月日 As Date
                                    dDate生年月日 = CDate(szUnit01)

                                    .Range("BD" & lngRowIndex).orientation = 0        ' 文字列の向き
                                    ' Formatting the cell as text before writing keeps the era
                                    ' string exactly as written, instead of letting Excel
                                    ' reinterpret it.
                                    .Range("BD" & lngRowIndex).NumberFormatLocal = "@"
                                    .Cells(lngRowIndex, "BD") = dDate生年月日.ToString("gy", cultJpCal)
                                    .Cells(lngRowIndex, "BX") = dDate生年月日.ToString("MM", cultJpCal)
                                    .Cells(lngRowIndex, "CJ") = dDate生年月日.ToString("dd", cultJpCal)

                                End If
                                Exit Select
                        End Select

                        ' 生年月日の月
                        szCell = "r" & iSub & "c6"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        ' Field c6 goes whole into one cell. As with every field below, only the
                        ' prefecture group decides the column.
                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                ' CV
                                szCell = "CV"
                                Exit Select
                            Case "長野県"
                                ' CT
                                szCell = "CT"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                ' CS
                                szCell = "CS"
                                Exit Select
                            Case "徳島県"
                                szCell = "DC"
                                Exit Select
                            Case "香川県"
                                szCell = "CR"
                                Exit Select
                            Case Else
                                szCell = "CY"
                                Exit Select
                        End Select
                        If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01

                        ' 生年月日の日
                        szCell = "r" & iSub & "c7"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                szCell = "DP"
                                Exit Select
                            Case "長野県"
                                szCell = "DN"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "DM"
                                Exit Select
                            Case "徳島県"
                                szCell = "DW"
                                Exit Select
                            Case "香川県"
                                szCell = "DL"
                                Exit Select
                            Case Else
                                szCell = "DQ"
                        End Select
                        ' Field c7 is split one character per cell over two cells four columns
                        ' apart. SetStrCol always writes both cells, so a short or empty value
                        ' blanks the unused one instead of leaving template content.
                        SetStrCol(objSheet, szUnit01, szCell, lngRowIndex, 0, 2, 4)

                        ' 卒業年の年号 ( 中学校 )
                        szCell = "r" & iSub & "c8"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                szCell = "DX"
                                Exit Select
                            Case "長野県"
                                szCell = "DV"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "DU"
                                Exit Select
                            Case "徳島県"
                                szCell = "EE"
                                Exit Select
                            Case "香川県"
                                szCell = "DT"
                                Exit Select
                            Case Else
                                szCell = "DY"
                                Exit Select
                        End Select
                        ' Field c8 is spread over three cells four columns apart, the same layout
                        ' as the page number.
                        SetStrCol(objSheet, szUnit01, szCell, lngRowIndex, 0, 3, 4)

                        ' 卒業年の月 ( 中学校 )
                        szCell = "r" & iSub & "c10"
                        szUnit01 = getItemData(szFnameSjis, szCell)
                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                szCell = "EJ"
                                Exit Select
                            Case "長野県"
                                szCell = "EH"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "EG"
                                Exit Select
                            Case "徳島県"
                                szCell = "EQ"
                                Exit Select
                            Case "香川県"
                                szCell = "EF"
                                Exit Select
                            Case Else
                                szCell = "EK"
                                Exit Select
                        End Select
                        ' Only the first character of field c10 is written. Substring(0, 1) cannot
                        ' fail here because the Length check excludes an empty string.
                        If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01.Substring(0, 1)

                        ' 卒業年の日 ( 中学校 )
                        szCell = "r" & iSub & "c11"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                szCell = "EN"
                                Exit Select
                            Case "長野県"
                                szCell = "EL"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "EK"
                                Exit Select
                            Case "徳島県"
                                szCell = "EU"
                                Exit Select
                            Case "香川県"
                                szCell = "EJ"
                                Exit Select
                            Case Else
                                szCell = "EO"
                                Exit Select
                        End Select
                        ' Field c11 is split over two cells, as c7 is.
                        SetStrCol(objSheet, szUnit01, szCell, lngRowIndex, 0, 2, 4)

                        ' 卒業年の年号 ( 高等学校 )
                        szCell = "r" & iSub & "c12"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                szCell = "EV"
                                Exit Select
                            Case "長野県"
                                szCell = "ET"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "ES"
                                Exit Select
                            Case "徳島県"
                                szCell = "FC"
                                Exit Select
                            Case "香川県"
                                szCell = "ER"
                                Exit Select
                            Case Else
                                szCell = "EW"
                                Exit Select
                        End Select
                        ' Field c12 is split over three cells, as c8 is.
                        SetStrCol(objSheet, szUnit01, szCell, lngRowIndex, 0, 3, 4)

                        ' 卒業年の月 ( 高等学校 )
                        szCell = "r" & iSub & "c14"
                        szUnit01 = getItemData(szFnameSjis, szCell)
                        Select Case szgTodo
                            Case "愛知県", "鳥取県"
                                szCell = "FH"
                                Exit Select
                            Case "長野県"
                                szCell = "FF"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "FE"
                                Exit Select
                            Case "徳島県"
                                szCell = "FO"
                                Exit Select
                            Case "香川県"
                                szCell = "FD"
                                Exit Select
                            Case Else
                                szCell = "FI"
                                Exit Select
                        End Select
                        ' As with c10, only the first character of c14 is kept.
                        If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01.Substring(0, 1)

                        ' 卒業年の日 ( 高等学校 )
                        szCell = "r" & iSub & "c15"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        Select Case szgTodo
                            Case "長野県"
                                ' For 長野県, the two-row area spanning FJ to GU is unmerged and then
                                ' re-merged as FJ:GK for this field and GL:GV for field c16. This
                                ' gives each value its own area, and the value is written straight
                                ' away.
                                .Range("FJ" & lngRowIndex & ":" & "GU" & lngRowIndex + 1).MergeCells = False
                                .Range("FJ" & lngRowIndex & ":" & "GK" & lngRowIndex + 1).MergeCells = True
                                .Range("GL" & lngRowIndex & ":" & "GV" & lngRowIndex + 1).MergeCells = True
                                szCell = "FJ"
                                If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01
                                Exit Select
                            Case "愛知県", "鳥取県"
                                szCell = "FL"
                                Exit Select
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "FI"
                                Exit Select
                            Case "徳島県"
                                szCell = "FS"
                                Exit Select
                            Case "香川県"
                                szCell = "FH"
                                Exit Select
                            Case Else
                                szCell = "FM"
                                Exit Select
                        End Select

                        ' 卒業学部 ( 高校 )
                        If szCell <> "FJ" Then
                            If szUnit01.Length > 0 Then .Cells(lngRowIndex, szCell) = szUnit01
                        End If

                        ' 卒業学部 ( 大学 )
                        ' 学科
                        szCell = "r" & iSub & "c16"
                        szUnit01 = getItemData(szFnameSjis, szCell)

                        ' Field c16 is placed only for the prefectures in these four branches; for
                        ' any other szgTodo it is read but not written. Merging the two-row block
                        ' before writing makes the value fill the whole area.
                        Select Case szgTodo
                            Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県", "千葉県", "東京都", "神奈川県", "静岡県", "群馬県", "山梨県", "石川県", "新潟県", "岐阜県", "京都府", "大阪府", "兵庫県", "和歌山県", "岡山県", "広島県", "三重県", "滋賀県", "愛媛県", "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県", "宮崎県", "佐賀県", "鹿児島県"
                                szCell = "GK"
                                .Range(szCell & lngRowIndex & ":" & "GU" & lngRowIndex + 1).MergeCells = True
                                If szUnit01.Length > 0 Then
                                    .Cells(lngRowIndex, szCell) = szUnit01
                                End If
                                Exit Select
                            Case "長野県"
                                szCell = "GL"
                                If szUnit01.Length > 0 Then
                                    .Cells(lngRowIndex, szCell) = szUnit01
                                End If
                                Exit Select
                            Case "愛知県"
                                szCell = "GR"
                                If szUnit01.Length > 0 Then
                                    .Cells(lngRowIndex, szCell) = szUnit01
                                End If
                                Exit Select
                            Case "香川県"
                                szCell = "GG"
                                .Range(szCell & lngRowIndex & ":" & "GQ" & lngRowIndex + 1).MergeCells = True
                                If szUnit01.Length > 0 Then
                                    .Cells(lngRowIndex, szCell) = szUnit01
                                End If
                                Exit Select

                        End Select
                        ' Each record takes two sheet rows, matching the two-row merges above.
                        lngRowIndex = lngRowIndex + 2
                    Next    ' ======== ( ループブロック １枚目 左
                    ' ==========================================================================================================================================
                End With
                ' Stops once j reaches iNumSheet. Otherwise the next page is the copy named by
                ' getSheetName(j), which 必要なシート数をコピー created earlier.
                j = j + 1
                If j >= iNumSheet Then
                    Exit Do
                End If
                szSheet = getSheetName(j)
            Loop
            ' The last page filled is activated before Excel is shown.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' Any COM error during filling ends the whole run, and pages already written stay in
            ' the open workbook. The inner Try keeps a second failure, while Excel is being shown,
            ' from escaping.
            If bVisible = True Then
                Try
                    objExcel.visible = True
                Catch
                End Try
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Works like SetStrCol, except that on the first row the last character lands one column left
    ''' of the regular step. With iColNum 3 and iColStep 4, the offsets passed to ModExcel.GetSzCol
    ''' are 0, 4 and 7. The second row, used only when iRow2 is not 0, keeps the regular offsets.
    ''' </summary>
    Private Sub SetStrCol和歌山(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        ' 渡された変数から、１セル に１文字ずつ、順番に文字を入れていく
        ' 書き込むセルは、 Col:GetSzCol と row で決まる
        ' 上下にデータが入る場合は、最初の一文字は上の Row に、もう一文字は下の Rowに
        ' 例） 上下段順  1,5,2,6,3,7,4,8   ( 0, 1, 2 ,3 ,4 ,5 ,6 ,7)
        ' 例） 左右段順  1,2,3,4,5,6,7,8
        Dim i As Long
        Dim szSetWord As String
        Dim szSetCell As String

        With sheet
            For i = 1 To iColNum
                ' Positions past the end of szStr get an empty string, so all iColNum cells are
                ' always written and their old contents cleared.
                If Len(szStr) >= i Then    ' 書き込む文字が残っている
                    szSetWord = Mid$(szStr, i, 1)
                Else
                    szSetWord = ""          ' 書き込む文字は、もう残っていない
                End If

                If i = iColNum Then
                    ' 最終文字のアドレスは特殊な計算式でもとめる
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep - 1) & Trim(iRow1)
                Else
                    ' その他の文字のアドレスは ヘッダセルのアドレス + iColStep である
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                End If
                .Range(szSetCell).Value = szSetWord
            Next
            If iRow2 <> 0 Then
                ' iCol2 が 0 なのは １行の場合
                ' 上下段文字が入る場合、下の段に もう一行。 iColnum2 減らす (column)
                For i = 1 To iColNum
                    ' The second row takes characters iColNum+1 to 2*iColNum. For example,
                    ' 12345678 with iColNum 4 puts 1 to 4 on iRow1 and 5 to 8 on iRow2.
                    If Len(szStr) >= i + iColNum Then    ' 書き込む文字が残っている
                        szSetWord = Mid$(szStr, i + iColNum, 1)
                    Else
                        szSetWord = ""          ' 書き込む文字は、もう残っていない
                    End If

                    ' データの書き込み先のアドレスを作る
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szSetCell).Value = szSetWord
                Next
            End If
        End With    ' sheet
    End Sub
    ''' <summary>
    ''' Has the same steps as SetStrCol和歌山, including the one-column shift of the last first-row
    ''' character; that shift is its only difference from SetStrCol.
    ''' </summary>
    Private Sub SetStrCol青森(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        ' 渡された変数から、１セル に１文字ずつ、順番に文字を入れていく
        ' 書き込むセルは、 Col:GetSzCol と row で決まる
        ' 上下にデータが入る場合は、最初の一文字は上の Row に、もう一文字は下の Rowに
        ' 例） 上下段順  1,5,2,6,3,7,4,8   ( 0, 1, 2 ,3 ,4 ,5 ,6 ,7)
        ' 例） 左右段順  1,2,3,4,5,6,7,8
        Dim i As Long
        Dim szSetWord As String
        Dim szSetCell As String

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then    ' 書き込む文字が残っている
                    szSetWord = Mid$(szStr, i, 1)
                Else
                    szSetWord = ""          ' 書き込む文字は、もう残っていない
                End If

                If i = iColNum Then
                    ' 最終文字のアドレスは特殊な計算式でもとめる
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep - 1) & Trim(iRow1)
                Else
                    ' その他の文字のアドレスは ヘッダセルのアドレス + iColStep である
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                End If
                .Range(szSetCell).Value = szSetWord

            Next
            If iRow2 <> 0 Then
                ' iCol2 が 0 なのは １行の場合
                ' 上下段文字が入る場合、下の段に もう一行。 iColnum2 減らす (column)
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then    ' 書き込む文字が残っている
                        szSetWord = Mid$(szStr, i + iColNum, 1)
                    Else
                        szSetWord = ""          ' 書き込む文字は、もう残っていない
                    End If

                    ' データの書き込み先のアドレスを作る
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szSetCell).Value = szSetWord
                Next
            End If
        End With    ' sheet
    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell along row iRow1, starting at szCol and moving iColStep
    ''' columns per character. For example, 001 with DF, step 4 and three cells goes to offsets 0, 4
    ''' and 8 from DF on row 8. Every call in this module passes 0 for iRow2, so only the first loop
    ''' runs.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        ' 渡された変数から、１セル に１文字ずつ、順番に文字を入れていく
        ' 書き込むセルは、 Col:GetSzCol と row で決まる
        ' 上下にデータが入る場合は、最初の一文字は上の Row に、もう一文字は下の Rowに
        ' 例） 上下段順  1,5,2,6,3,7,4,8   ( 0, 1, 2 ,3 ,4 ,5 ,6 ,7)
        ' 例） 左右段順  1,2,3,4,5,6,7,8
        Dim i As Long
        Dim szSetWord As String
        Dim szSetCell As String

        With sheet
            ' Mid$ is 1-based, so i starts at 1 and the column offset is (i - 1) * iColStep.
            For i = 1 To iColNum
                If Len(szStr) >= i Then    ' 書き込む文字が残っている
                    szSetWord = Mid$(szStr, i, 1)
                Else
                    szSetWord = ""          ' 書き込む文字は、もう残っていない
                End If

                ' データの書き込み先のアドレスを作る
                szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szSetCell).Value = szSetWord
            Next
            If iRow2 <> 0 Then
                ' iCol2 が 0 なのは １行の場合
                ' 上下段文字が入る場合、下の段に もう一行。 iColnum2 減らす (column)
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then    ' 書き込む文字が残っている
                        szSetWord = Mid$(szStr, i + iColNum, 1)
                    Else
                        szSetWord = ""          ' 書き込む文字は、もう残っていない
                    End If

                    ' データの書き込み先のアドレスを作る
                    szSetCell = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szSetCell).Value = szSetWord
                Next
            End If
        End With    ' sheet
    End Sub

    ''' <summary>
    ''' Counts the records in the key file and makes one sheet for each 30 of them, returning the
    ''' page count through iNumSheet. Each new sheet is a copy of the previous page inserted right
    ''' after it.
    ''' </summary>
    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iBlock1 As Integer
        Dim iBlock As Integer
        Dim iNumBunkatu As Integer
        Dim szKey As String
        Dim szSheetname As String

        iBlock1 = 0
        iBlock = 0
        iNumBunkatu = 0
        szKey = ""
        szSheetname = ""

        ' 何分割データがあるか調べる spliter は 30。 最大 = 15????
        iBlock1 = 0
        ' Records are counted by probing r0c1, r1c1 and so on until ModExcel.existItemData reports
        ' a key missing. The count therefore stops at the first gap, and a record counts only if
        ' its field c1 exists.
        Do
            szKey = "r" & iBlock1 & "c" & 1

            If ModExcel.existItemData(szFnameSjis, szKey) = False Then
                ' データがない
                Exit Do
            End If    ' 取りあえずデータの xy から 分割ブロック数を参照する
            iBlock1 = iBlock1 + 1
        Loop

        ' The Double quotient is rounded when stored in an Integer, which can round down, so the
        ' check below adds a page for any remainder. For example, 31 records give 1.03, which
        ' rounds to 1, and since 30 < 31 the result becomes 2. 75 records give 2.5, which rounds
        ' to 2 and becomes 3. Zero records give 0 pages.
        iNumBunkatu = iBlock1 / 30
        If iNumBunkatu * 30 < iBlock1 Then
            iNumBunkatu = iNumBunkatu + 1    ' 端数分 +1
        End If

        ' 必要数までシートをコピー
        For iBlock = 2 To iNumBunkatu
            ' Copy with after places the new sheet directly behind the current one. The code then
            ' expects the copy to carry the name getSheetName returns, such as the base name
            ' followed by (2) for the second page.
            sheet.Copy(after:=sheet)
            szSheetname = getSheetName(iBlock - 1)
            System.Threading.Thread.Sleep(100)
            szSheetname = getSheetName(iBlock - 1)
            ' Moving sheet to the new copy makes the next pass copy it and insert the following
            ' page after it, keeping the pages in order. If the expected name does not exist, the
            ' lookup throws and the caller's Catch handles it.
            sheet = objExcel.sheets(szSheetname)    ' 次のシートに焦点を移す

        Next
        iNumSheet = iNumBunkatu
    End Sub

    ''' <summary>
    ''' Maps a zero-based page number to its sheet name: page 0 is szgSheetNameOrg itself, and page
    ''' n is that name followed by a space and (n+1). For example, 3 gives the base name followed by
    ''' (4).
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function
End Module
