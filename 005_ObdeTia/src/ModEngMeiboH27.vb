' Copies a template workbook to a destination path, opens the copy in Excel through late-bound COM
' automation, and fills a staff roster sheet from keyed items read out of a temporary text file.
' The region held in szgTodo picks the template sheet's name and several region-specific cell
' positions. Entries are written thirty per sheet. The template sheet is first duplicated once for
' each further block of thirty, and the copies are then found by the names Excel gives duplicates,
' such as "name (2)". Option Strict Off is what allows the untyped calls on objExcel and sheet.
Option Strict Off
Option Explicit On

Module ModEngMeiboH27
    ''' <summary>
    ''' Regions not listed in the Select Case below are given this default name.
    ''' </summary>
    Private szgSheetNameOrg As String = "技術職員名簿"

    '***************************************************************************************
    '*　機能：新規のエクセルファイルを開き、技術者名簿に書き込む（外部呼び出し用）
    '***************************************************************************************
    Public Sub FenvovexEngMeiboExOutMainH27()

        ' Returns before Excel is started when the template is absent.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", vbInformation)
            Exit Sub
        End If
        ' The existing target is deleted only after the user confirms, because File.Copy without
        ' an overwrite flag throws when the destination exists.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Try
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを上書きできませんでした（" & szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If
        ' This copy sits outside any Try, so a failure here propagates out of the sub.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Dim objExcel As Object = Nothing
        Try
            objExcel = CreateObject("Excel.Application")
            Call objExcel.workbooks.open(szgDstFullPath)
            ' True asks the filler to make Excel visible once it finishes the fill.
            Keisin技術職員名簿ExOut(objExcel, True)
            ' Excel is still hidden only if the filler exited early or caught its own error, so
            ' the instance is quit here.
            If objExcel.visible = False Then
                QuitExcel(objExcel)
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' objExcel is still Nothing if CreateObject itself failed.
            QuitExcel(objExcel)
        End Try

    End Sub

    '***************************************************************************************
    '*　機能：技術職員名簿
    '***************************************************************************************
    Public Sub Keisin技術職員名簿ExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim szFname As String

        ' Picks the template sheet's name for the region, and any region not listed gets the
        ' default. For example, "千葉県" selects "25-11-2".
        Select Case szgTodo
            Case "国交省"
                szgSheetNameOrg = "別紙二"
            Case "関東地方"
                szgSheetNameOrg = "様式二十五号号の十一・別紙二"
            Case "中部地方"
                szgSheetNameOrg = "別紙二　技術職員名簿"
            Case "九州地方", "岩手県"
                szgSheetNameOrg = "別紙2"
            Case "奈良県", "北海道", "神奈川県", "広島県", "大阪府", "香川県"
                szgSheetNameOrg = "技術職員名簿"
            Case "山形県"
                szgSheetNameOrg = "別紙二"
            Case "宮城県"
                szgSheetNameOrg = "技術職員名簿"
            Case "山梨県"
                szgSheetNameOrg = "別紙２"
            Case "千葉県"
                szgSheetNameOrg = "25-11-2"
            Case "茨城県"
                szgSheetNameOrg = "改正後（様式）"
            Case "秋田県", "東京都", "鳥取県", "岡山県", "愛媛県", "宮崎県", "大分県", "滋賀県", "島根県", "高知県"
                szgSheetNameOrg = "改正後"
            Case "三重県"
                szgSheetNameOrg = "第二十五号の十一（別紙２技術職員名簿）"
            Case "京都府"
                szgSheetNameOrg = "（別紙二）技術職員名簿"
            Case "兵庫県"
                szgSheetNameOrg = "技術職員名簿（別紙２）"
            Case "佐賀県"
                szgSheetNameOrg = "技術職員名簿（別紙二）"
            Case Else
                szgSheetNameOrg = "技術職員名簿"
        End Select
        ' Every row value below is looked up in this temp file, so the fill is abandoned if it is
        ' missing. Excel stays hidden, and the caller then quits it.
        szFname = GetTmpFolder()
        AppendBackslash(szFname)
        szFname = szFname & "tempSjis.txt"
        If System.IO.File.Exists(szFname) = False Then
            MsgBox("ファイルがありません（" & szFname & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        Dim szSheetName As String = szgSheetNameOrg
        Dim sheet As Object = Nothing
        Dim szResult As String = ""
        Dim iRow As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim iSheetNo As Integer = 0
        Dim iItemNoAll As Integer = 0
        Dim dt As Date
        Dim szCol As String = ""
        Dim ci As New System.Globalization.CultureInfo("ja-JP", False)


        ' With JapaneseCalendar, the "g" format specifier yields the era name and "y" the era
        ' year. The False argument ignores user overrides of the culture settings.
        ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            ' Throws into the Catch below if the workbook has no sheet with this name.
            sheet = objExcel.sheets(szSheetName)
            ' This runs on the template before it is duplicated, so the copies inherit its effect.
            DeleteAddShape(sheet)

            必要なシート数をコピー(szFname, objExcel, sheet, iNumSheet)

            ' Each pass fills one sheet, and iSheetNo counts the sheets already done.
            While (1)
                'Sheetの指定
                sheet = objExcel.sheets(szSheetName)
                sheet.select()

                ' Only these regions get the company name, each in its own cell position.
                Select Case szgTodo

                    Case "関東地方"
                        sheet.Cells(6, "EX") = szgCorp
                    Case "茨城県"
                        sheet.Cells(6, "FG") = szgCorp
                        If IsDate(szgKimatubi) Then
                            dt = szgKimatubi
                            sheet.Cells(8, "FG") = dt.ToString("g y 年 M 月 d 日", ci)
                        End If
                    Case "三重県"
                        sheet.Cells(6, "ER") = "申請者　" & szgCorp
                    Case "静岡県", "長崎県"
                        sheet.Cells(9, "EY") = szgCorp
                    Case "広島県"
                        sheet.Cells(9, "EM") = szgCorp
                    Case "千葉県"
                        sheet.Cells(78, "FH") = szgCorp  '2014-12-11

                End Select

                ' Page number, three digits wide. For example, the second sheet gets "002",
                ' written one digit per cell by SetStrCol, four columns apart.
                szResult = CStr(iSheetNo + 1)
                szResult = szResult.PadLeft(3, "0"c)
                Select Case szgTodo
                    Case "北海道"
                        SetStrCol(sheet, szResult, "DK", 8, 0, 3, 4)
                    Case "石川県"
                        SetStrCol(sheet, szResult, "DF", 8, 0, 3, 4)
                    Case "広島県"
                        SetStrCol(sheet, szResult, "DI", 12, 0, 3, 4)
                    Case Else
                        SetStrCol(sheet, szResult, "DI", 8, 0, 3, 4)
                End Select


                ' Each entry takes two rows, so thirty entries span rows 16 to 74 (20 to 78 for
                ' 広島県).
                iRow = 16
                If szgTodo = "広島県" Then
                    iRow = 20
                End If

                For k As Integer = 0 To 29
                    ' Entry index across all sheets. For example, sheet index 1 with k = 0 reads
                    ' key "r30c1".
                    iItemNoAll = k + iSheetNo * 30
                    szResult = "r" & CStr(iItemNoAll) & "c1"
                    szResult = getItemData(szFname, szResult)
                    If (szResult.Length > 0) Then
                        sheet.Cells(iRow, "N") = szResult
                    End If

                    szResult = "r" & CStr(iItemNoAll) & "c4"
                    szResult = getItemData(szFname, szResult)
                    If (szResult.Length > 0) Then
                        sheet.Cells(iRow, "R") = szResult
                    End If

                    ' c5 is treated as a date. Era-year, month and day go into three cells that
                    ' are set to text format first, so Excel keeps the strings as written. 北海道
                    ' instead receives the raw string.
                    szResult = "r" & CStr(iItemNoAll) & "c5"
                    szResult = getItemData(szFname, szResult)
                    Select Case szgTodo
                        Case "北海道"
                            sheet.Cells(iRow, "BH") = szResult
                        Case "石川県"
                            If IsDate(szResult) Then
                                dt = szResult
                                sheet.Range("BA" & CStr(iRow)).orientation = 0
                                sheet.Range("BA" & CStr(iRow)).NumberFormatLocal = "@"
                                sheet.Range("BU" & CStr(iRow)).NumberFormatLocal = "@"
                                sheet.Range("CG" & CStr(iRow)).NumberFormatLocal = "@"
                                sheet.Cells(iRow, "BA") = dt.ToString("gy", ci)
                                sheet.Cells(iRow, "BU") = dt.ToString("MM", ci)
                                sheet.Cells(iRow, "CG") = dt.ToString("dd", ci)

                            End If

                        Case Else
                            If IsDate(szResult) Then
                                dt = szResult
                                sheet.Range("BD" & CStr(iRow)).orientation = 0
                                sheet.Range("BD" & CStr(iRow)).NumberFormatLocal = "@"
                                sheet.Range("BX" & CStr(iRow)).NumberFormatLocal = "@"
                                sheet.Range("CJ" & CStr(iRow)).NumberFormatLocal = "@"
                                sheet.Cells(iRow, "BD") = dt.ToString("gy", ci)
                                sheet.Cells(iRow, "BX") = dt.ToString("MM", ci)
                                sheet.Cells(iRow, "CJ") = dt.ToString("dd", ci)

                            End If

                    End Select

                    ' c4 is read a second time and also written to a region-dependent column.
                    szResult = "r" & CStr(iItemNoAll) & "c4"
                    szResult = getItemData(szFname, szResult)
                    Select Case szgTodo
                        Case "北海道"
                            szCol = "CX"
                        Case "石川県"
                            szCol = "CS"
                        Case Else
                            szCol = "CV"
                    End Select
                    If (szResult.Length > 0) Then
                        sheet.Cells(iRow, szCol) = szResult
                    End If

                    szResult = "r" & CStr(iItemNoAll) & "c5"
                    szResult = getItemData(szFname, szResult)
                    ' With two cells, only the first two characters of c5 are written.
                    SetStrCol(sheet, szResult, "DP", iRow, 0, 2, 4)

                    szResult = "r" & CStr(iItemNoAll) & "c6"
                    szResult = getItemData(szFname, szResult)
                    SetStrCol(sheet, szResult, "DX", iRow, 0, 3, 4)

                    szResult = "r" & CStr(iItemNoAll) & "c7"
                    szResult = getItemData(szFname, szResult)
                    If (szResult.Length > 0) Then
                        ' Only the first character of c7 is kept.
                        sheet.Cells(iRow, "EJ") = szResult.Substring(0, 1)
                    End If

                    szResult = "r" & CStr(iItemNoAll) & "c8"
                    szResult = getItemData(szFname, szResult)
                    SetStrCol(sheet, szResult, "EN", iRow, 0, 2, 4)

                    szResult = "r" & CStr(iItemNoAll) & "c9"
                    szResult = getItemData(szFname, szResult)
                    SetStrCol(sheet, szResult, "EV", iRow, 0, 3, 4)

                    szResult = "r" & CStr(iItemNoAll) & "c10"
                    szResult = getItemData(szFname, szResult)
                    If (szResult.Length > 0) Then
                        sheet.Cells(iRow, "FH") = szResult.Substring(0, 1)
                    End If

                    szResult = "r" & CStr(iItemNoAll) & "c11"
                    szResult = getItemData(szFname, szResult)
                    If (szResult.Length > 0) Then
                        sheet.Cells(iRow, "FL") = szResult
                    End If

                    iRow = iRow + 2
                Next k

                iSheetNo = iSheetNo + 1
                ' The check comes after the fill, so at least one sheet is always filled, even
                ' when iNumSheet is 0.
                If (iSheetNo >= iNumSheet) Then
                    Exit While
                End If
                ' For example, iSheetNo 1 gives the original name followed by " (2)".
                szSheetName = getSheetName(iSheetNo)
            End While

            ' Activates the last sheet filled and shows Excel, which tells the caller not to quit
            ' it.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' After an error, Excel is left hidden, so the caller quits it.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        Dim i As Long
        Dim sz As String
        Dim szColCode As String

        ' Writes szStr one character per cell across iColNum cells, at column offsets of
        ' (i-1)*iColStep from szCol as computed by GetSzCol. For example, "003", "DI", 3 and 4
        ' fill offsets 0, 4 and 8 on row iRow1. Cells beyond the string's length are cleared with
        ' "".
        With sheet
            For i = 1 To iColNum
                If (Len(szStr) >= i) Then
                    sz = Mid(szStr, CType(i, Int32), 1)
                Else
                    sz = ""
                End If
                szColCode = GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(szColCode).Value = sz
            Next i

            ' Every caller here passes 0, so only the first row is written. A nonzero iRow2 would
            ' receive characters iColNum+1 onward.
            If (iRow2 = 0) Then
                Exit Sub
            End If

            For i = 1 To iColNum
                If (Len(szStr) >= (i + iColNum)) Then
                    sz = Mid(szStr, CType(i + iColNum, Int32), 1)
                Else
                    sz = ""
                End If
                szColCode = GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow2))
                .Range(szColCode).Value = sz
            Next i
        End With

    End Sub

    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim iNumsheet1 As Integer = 0
        Dim szItem As String = ""
        Dim szSheetName As String = ""

        i = 0
        ' Counts entries by probing "r0c1", "r1c1" and so on, and the first missing key ends the
        ' count.
        While (1)
            szItem = "r" & CStr(i) & "c1"
            If (existItemData(szFnameSjis, szItem) = False) Then
                Exit While
            End If
            i = i + 1
        End While
        ' CInt rounds (half to even) rather than truncating, so the next check adds a sheet
        ' whenever rounding went down. For example, 31 entries give 1, then 2; 75 give 2.5, which
        ' rounds to 2, then 3; 45 give 2 directly.
        iNumsheet1 = CInt(i / 30)
        If (iNumsheet1 * 30) < i Then
            iNumsheet1 = iNumsheet1 + 1
        End If

        ' Each copy goes after the current sheet, and sheet is then moved to that copy, so copies
        ' stay in order. Zero or one sheet needed means no copies.
        For j = 2 To iNumsheet1
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(j - 1)
            ' Pauses before the new copy is looked up by name.
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(j - 1)

            sheet = objExcel.sheets(szSheetName)

        Next j
        ' Returned through ByRef. The caller looks each sheet up again by name rather than relying
        ' on the reassigned sheet.
        iNumSheet = iNumsheet1

    End Sub


    'sheet名を得る
    Private Function getSheetName(iSheetNo As Integer) As String
        Dim szSheetName As String

        ' Index 0 is the template itself. Index n follows Excel's naming of duplicates, the
        ' original name plus " (n+1)".
        If (iSheetNo = 0) Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = szgSheetNameOrg & " (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
        getSheetName = szSheetName
    End Function

End Module
