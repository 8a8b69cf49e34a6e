' Fills a copy of an Excel workbook with per-person rows read from a temporary text file and
' leaves it open on screen. The entry routine checks the source workbook, deletes an old output
' after confirmation, copies the source and opens the copy through Excel automation, then passes
' the Excel object to ExOut. ExOut first counts the entries and clones the template sheet so there
' is one sheet per 30 entries. It then walks those sheets in order, writing header values and 30
' rows on each. Both the copy step and the fill loop find the clones by the names getSheetName
' builds, so they depend on the same naming.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module ModKinki1kyuKanriJyuko
    ''' <summary>
    ''' Name of the template sheet; getSheetName derives every cloned sheet's name from it.
    ''' </summary>
    Private szgSheetNameOrg As String = "1級監理受講者"


    ''' <summary>
    ''' Only the file at szgDstFullPath is opened and written; the workbook at szgSrcFullPath is
    ''' only copied, so each run starts from an unchanged template.
    ''' </summary>
    Public Sub Kinki1kyuKanriJyukoExOutMain()
        Dim szFname As String
        Dim szSrcFname As String
        Dim szDstFname As String

        Dim objExcel As Object
        Dim objSheets As Object
        Dim objSheet As Object

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' An existing output is deleted first because File.Copy without an overwrite flag fails on
        ' an existing target; if the delete fails, for example while the file is open, the run
        ' stops.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Try
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを上書きできませんでした。ファイルを閉じてから再度実行してください。", MsgBoxStyle.Information, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If

        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try
            ' Failure to create Excel or to open the copy lands in the Catch; on success the Excel
            ' instance stays running for ExOut to show.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            Call ExOut(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try
        Exit Sub

    End Sub

    ''' <summary>
    ''' Reads every value from tempSjis.txt in the temp folder through getItemData and writes it
    ''' into the open workbook. On a missing file or any error it quits Excel, so objExcel is
    ''' unusable afterwards. bVisible decides whether the finished workbook is shown.
    ''' </summary>
    Private Sub ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)

        Dim szFname As String
        Dim szSheetName As String
        Dim objSheet As Object
        Dim szBuffer As String
        Dim iSheet As Integer
        Dim iSheetNum As Integer
        Dim szDate As Date
        Dim iRow As Integer
        Dim elm As Integer
        Dim iElmIndex As Integer
        Dim i As Integer
        Dim jpc As New System.Globalization.CultureInfo("ja-JP", False)

        szFname = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFname)
        szFname = szFname & "tempSjis.txt"
        If System.IO.File.Exists(szFname) = False Then
            Call QuitExcel(objExcel)
            MsgBox("ファイルがありません（" & szFname & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        szSheetName = szgSheetNameOrg
        ' With JapaneseCalendar attached, "gg" and "yy" below produce the era name and the year
        ' within the era instead of a Gregorian year.
        jpc.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            objSheet = objExcel.sheets(szSheetName)
            ' Shape cleanup runs on the template before it is cloned, so every copy inherits the
            ' result.
            Call DeleteAddShape(objSheet)

            'シートのコピー
            Call 必要なシート数をコピー(szFname, objExcel, objSheet, iSheetNum)

            iSheet = 0
            ' The body runs at least once, so sheet 0 is filled even when iSheetNum is 0;
            ' otherwise the test after the rows stops after iSheetNum sheets.
            Do

                objSheet = objExcel.sheets(szSheetName)

                'シートのアクティブ化
                objSheet.select()

                '縮小して印刷を「はい」にする
                objSheet.Range("C9:U38").ShrinkToFit = True

                '事業所名
                objSheet.Cells(3, "T") = szgCorp
                objSheet.Range("T3:U3").MergeCells = True

                '末日の和暦
                szBuffer = getItemData(szFname, "kimatubi")
                ' If kimatubi is missing or not a date, T4 keeps whatever the template holds.
                If IsDate(szBuffer) = True Then
                    szDate = CDate(szBuffer)
                    szBuffer = szDate.ToString("ggyy年MM月dd日", jpc)
                    objSheet.Cells(4, "T") = szBuffer
                    objSheet.Range("T4:U4").MergeCells = True
                End If


                ' Rows 9 to 38 hold one sheet's 30 entries, matching the C9:U38 shrink range and
                ' the 30-per-sheet count used when cloning.
                iRow = 9                                '行の位置

                For elm = 0 To 29
                    ' Entry number across all sheets: the fourth row (elm 3) on the third sheet
                    ' (iSheet 2) reads keys k63c1 to k63c13.
                    iElmIndex = elm + iSheet * 30

                    '"k" & iElmIndex & "c1" はサンプルです。以下同様
                    '氏名１  |
                    szBuffer = ("k" & iElmIndex & "c1")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "C") = szBuffer
                    End If
                    '氏名２  |
                    szBuffer = ("k" & iElmIndex & "c2")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "D") = szBuffer
                    End If

                    '職歴番号
                    szBuffer = ("k" & iElmIndex & "c3")
                    szBuffer = getItemData(szFname, szBuffer)
                    objSheet.Cells(iRow, "E") = szBuffer

                    '資格名
                    szBuffer = ("k" & iElmIndex & "c4")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "F") = szBuffer
                    End If

                    '受講者番
                    szBuffer = ("k" & iElmIndex & "c5")
                    szBuffer = getItemData(szFname, szBuffer)
                    ' Puts one character per cell: "12" puts "1" in G and "2" in the next column;
                    ' characters after the second are dropped.
                    Call SetStrCol(objSheet, szBuffer, "G", iRow, 0, 2, 1)

                    '修了証整理番号
                    szBuffer = ("k" & iElmIndex & "c6")
                    szBuffer = getItemData(szFname, szBuffer)
                    Call SetStrCol(objSheet, szBuffer, "I", iRow, 0, 3, 1)

                    '整理番号
                    szBuffer = ("k" & iElmIndex & "c7")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        ' Only the first character is kept here, as with c10 in column R.
                        objSheet.Cells(iRow, "L") = szBuffer.Substring(0, 1)
                    End If

                    '資格者証
                    szBuffer = ("k" & iElmIndex & "c8")
                    szBuffer = getItemData(szFname, szBuffer)
                    Call SetStrCol(objSheet, szBuffer, "M", iRow, 0, 2, 1)

                    '第
                    szBuffer = ("k" & iElmIndex & "c9")
                    szBuffer = getItemData(szFname, szBuffer)
                    Call SetStrCol(objSheet, szBuffer, "O", iRow, 0, 3, 1)

                    '　号
                    szBuffer = ("k" & iElmIndex & "c10")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "R") = szBuffer.Substring(0, 1)
                    End If

                    '交付管理番号
                    szBuffer = ("k" & iElmIndex & "c11")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "S") = szBuffer
                    End If

                    '再交付
                    szBuffer = ("k" & iElmIndex & "c12")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "T") = szBuffer
                    End If

                    '入力日
                    szBuffer = ("k" & iElmIndex & "c13")
                    szBuffer = getItemData(szFname, szBuffer)
                    If szBuffer.Length > 0 Then
                        objSheet.Cells(iRow, "U") = szBuffer
                    End If


                    '次の行
                    iRow = iRow + 1
                Next

                'シート番号
                iSheet = iSheet + 1
                If iSheet >= iSheetNum Then
                    Exit Do
                End If
                szSheetName = getSheetName(iSheet)
            Loop

            ' objSheet is the last sheet filled, so that sheet is the one activated and shown.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            Call QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell across iColNum cells of row iRow1. It starts at szCol,
    ''' and each character's column comes from GetSzCol with an offset of (iOffset - 1) * iColStep.
    ''' Cells past the end of the string are set to empty. When iRow2 is non-zero, the next iColNum
    ''' characters go into the same columns on row iRow2.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, _
                   ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, _
                   ByVal iColStep As Long)

        Dim iOffset As Long
        Dim szCell As String
        Dim szChar As String

        With sheet
            'ふつうにセット
            For iOffset = 1 To iColNum

                ' Mid is 1-based; a short or empty string writes empty values into the remaining
                ' cells, clearing what the template held there.
                If Len(szStr) >= iOffset Then
                    szChar = Mid(szStr, iOffset, 1)
                Else
                    szChar = ""
                End If
                szCell = GetSzCol(szCol, (iOffset - 1) * iColStep) & Trim(iRow1)
                .Range(szCell).Value = szChar
            Next

            'iRow2が0ならオシマイ
            If iRow2 = 0 Then
                Exit Sub
            End If

            'iRow2が0でなければ該当行にもセット
            For iOffset = 1 To iColNum

                ' The second row takes characters iColNum+1 to 2*iColNum: with iColNum 3, "ABCDEF"
                ' puts "DEF" on iRow2.
                If Len(szStr) >= (iOffset + iColNum) Then
                    szChar = Mid(szStr, iOffset + iColNum, 1)
                Else
                    szChar = ""
                End If
                szCell = GetSzCol(szCol, (iOffset - 1) * iColStep) & Trim(iRow2)
                .Range(szCell).Value = szChar
            Next

        End With
    End Sub


    ''' <summary>
    ''' Counts entries by probing k0c1, k1c1 and so on until a key is missing, so only the unbroken
    ''' run from 0 counts. It returns the sheet count in iNumSheet and leaves sheet pointing at the
    ''' newest clone.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)

        Dim iElmNow As Integer      '数えた数
        Dim iSheetNeed As Integer   '必要なシート数
        Dim i As Integer, j As Integer
        Dim szItem As String
        Dim szSheetName As String
        Dim szBuffer As String
        Dim objYosei As Object
        Dim bIT As Boolean

        iElmNow = 0

        While (1)
            szItem = "k" & iElmNow & "c1"
            If ModExcel.existItemData(szFnameSjis, szItem) = False Then
                Exit While
            End If
            iElmNow = iElmNow + 1
        End While

        '必要なシート数を計算する
        iSheetNeed = iElmNow / 30   '1シート当たり30個
        ' Assigning the quotient to an Integer rounds instead of truncating, so this check turns
        ' it into a ceiling. For 40 entries, 1.33 becomes 1, and 30 < 40 raises it to 2. For 45
        ' entries, 1.5 becomes 2, and 60 < 45 is false, so it stays 2.
        If iSheetNeed * 30 < iElmNow Then
            iSheetNeed = iSheetNeed + 1
        End If

        'シートを必要数までコピーする
        For i = 2 To iSheetNeed
            ' Each copy goes right after the current sheet, and sheet then moves to that copy, so
            ' the clones follow the template in index order.
            sheet.Copy(After:=sheet)
            szSheetName = getSheetName((i - 1))
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName((i - 1))
            ' The copy is looked up under getSheetName(i - 1); for i = 2 that name ends in " (2)",
            ' the same name the fill loop uses for iSheet 1.
            sheet = objExcel.sheets(szSheetName)
        Next i

        iNumSheet = iSheetNeed

    End Sub

    ''' <summary>
    ''' Maps a zero-based sheet index to a name: 0 gives the template name, and n gives the template
    ''' name plus " (n+1)", so 2 gives "1級監理受講者 (3)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String

        Dim szSheetName As String

        If iSheetNo = 0 Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = (szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")")
        End If

        getSheetName = szSheetName

    End Function

End Module
