''' <summary>
''' Copies a source workbook to a destination path, opens the copy in Excel through late-bound COM,
''' and fills a name-list sheet from a temporary text file read by key through getItemData. The main
''' entry checks both files, asks before overwriting, copies the workbook, and then calls ExOut.
''' ExOut first counts the entries, then copies the template sheet so that each sheet holds 15
''' entries, and writes five columns per entry into rows 7 to 21. Each copied sheet is found again
''' by the name that getSheetName builds.
''' </summary>
Module ModKinkiKeirisiMeibo
    Private szgSheetNameOrg As String = "経理士等名簿"

    Public Sub KinkiKeirisiMeiboExOutMain()

        ' The source workbook must exist, otherwise nothing is copied or opened.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' An existing destination is deleted only after the user confirms, and a failed delete
        ' stops the run before the copy.
        If System.IO.File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした（" & szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If
        ' The copy does not overwrite, so it relies on the delete above having cleared the
        ' destination path.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Dim objExcel As Object = Nothing
        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            ExOut(objExcel, True)
            ' Excel is left open for the user when ExOut made it visible, and quit when the fill
            ' ended hidden or stopped early.
            If objExcel.visible = False Then
                QuitExcel(objExcel)
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            QuitExcel(objExcel)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the opened workbook from the temp-folder file, then shows Excel only when bVisible is
    ''' True and no error occurred.
    ''' </summary>
    Private Sub ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameTemp As String
        szFnameTemp = GetTmpFolder()
        AppendBackslash(szFnameTemp)
        szFnameTemp = szFnameTemp & "tempSjis.txt"

        ' Without the data file no sheet is touched, and Excel stays hidden.
        If System.IO.File.Exists(szFnameTemp) = False Then
            MsgBox("ファイルがありません（" & szFnameTemp & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim szSheetName As String
        szSheetName = szgSheetNameOrg
        Dim sheet As Object
        sheet = Nothing

        Dim szItem As String
        szItem = ""
        Dim iCurPos As Integer
        Dim iNumSheet As Integer
        Dim iCurSheet As Integer
        Dim iItemNo As Integer
        iCurPos = 0
        iNumSheet = 0
        iCurSheet = 0
        iItemNo = 0

        '承認・用紙用の和暦計算
        Dim cultureJpYearBef As New System.Globalization.CultureInfo("ja-JP", False)
        '和暦表記に変更
        cultureJpYearBef.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            'シートはコピーしておく
            sheet = objExcel.sheets(szSheetName)
            DeleteAddShape(sheet)
            必要なシート数をコピー(szFnameTemp, objExcel, sheet, iNumSheet)

            Do
                sheet = objExcel.sheets(szSheetName)
                sheet.select()
                ' B7:F21 covers the 15 entry rows by the five data columns B to F.
                sheet.Range("B7:F21").ShrinkToFit = True

                iCurPos = 7
                For i As Integer = 0 To 14
                    iItemNo = i + iCurSheet * 15  '１シート目の時は0～14. ２シート目は15～29。3シート目は30～44
                    ' Keys take the form k<item>c<column>, for example the third row of the second
                    ' sheet gives i=2, iItemNo=17 and key "k17c0".
                    szItem = "k" & iItemNo & "c" & "0"
                    szItem = getItemData(szFnameTemp, szItem)
                    If szItem.Length > 0 Then
                        sheet.Cells(iCurPos, "B").HorizontalAlignment = xlCenter
                        sheet.Cells(iCurPos, "B") = szItem
                    End If

                    szItem = "k" & iItemNo & "c" & "1"
                    szItem = getItemData(szFnameTemp, szItem)
                    If szItem.Length > 0 Then
                        sheet.Cells(iCurPos, "C").HorizontalAlignment = xlCenter
                        sheet.Cells(iCurPos, "C") = szItem
                    End If

                    szItem = "k" & iItemNo & "c" & "2"
                    szItem = getItemData(szFnameTemp, szItem)
                    ' Column D is written even when the value is empty, whereas the other columns
                    ' keep their template content when no value is found.
                    sheet.Cells(iCurPos, "D") = szItem

                    szItem = "k" & iItemNo & "c" & "3"
                    szItem = getItemData(szFnameTemp, szItem)
                    If szItem.Length > 0 Then
                        sheet.Cells(iCurPos, "E").HorizontalAlignment = xlCenter
                        sheet.Cells(iCurPos, "E") = szItem
                    End If

                    szItem = "k" & iItemNo & "c" & "4"
                    szItem = getItemData(szFnameTemp, szItem)
                    If szItem.Length > 0 Then
                        sheet.Cells(iCurPos, "F") = szItem
                    End If

                    'xlsxの場合
                    iCurPos = iCurPos + 1
                Next

                iCurSheet = iCurSheet + 1
                ' The test runs after the body, so the first sheet is filled once even when
                ' iNumSheet is 0.
                If iCurSheet < iNumSheet Then
                    szSheetName = getSheetName(iCurSheet)
                Else
                    Exit Do
                End If
            Loop

            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

#Disable Warning BC42105 ' 関数はすべてのコード パスで値を返さない
#Disable Warning BC42105 ' 関数はすべてのコード パスで値を返さない
    ''' <summary>
    ''' Writes szStr one character per cell across iColNum cells, starting at szCol and moving
    ''' iColStep columns each time through GetSzCol. Characters past iColNum go to row iRow2 when it
    ''' is non-zero, and missing characters are written as empty. For example, "ABC" with iColNum 2
    ''' gives A and B on iRow1, then C and "" on iRow2.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)

        Dim i As Long
        Dim szChar As String, szColName As String
        For i = 1 To iColNum
            If Len(szStr) >= i Then
                szChar = Mid(szStr, i, 1)
            Else
                szChar = ""
            End If
            szColName = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
            sheet.Range(szColName).Value = szChar
        Next

        If iRow2 <> 0 Then
            For i = 1 To iColNum
                If Len(szStr) >= i + iColNum Then
                    szChar = Mid(szStr, i + iColNum, 1)
                Else
                    szChar = ""
                End If
                szColName = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                sheet.Range(szColName).Value = szChar
            Next
        End If

    End Sub
#Enable Warning BC42105 ' 関数はすべてのコード パスで値を返さない
#Enable Warning BC42105 ' 関数はすべてのコード パスで値を返さない


    ''' <summary>
    ''' Returns the sheet count through iNumSheet and leaves sheet pointing at the last copy.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)

        Dim k As Integer, s As Integer, m As Integer
        Dim szKey As String, szSheetName As String
        k = 0
        s = 0
        m = 0
        szKey = ""
        szSheetName = ""

        'ユーザー数がわからないので、固定値情報からユーザー数を求める
        k = 0
        ' Counts entries by probing k0c1, k1c1 and onward until the first missing key, so a gap
        ' ends the count.
        Do
            szKey = "k" & k & "c" & "1"
            If existItemData(szFnameSjis, szKey) = False Then Exit Do
            k = k + 1
        Loop

        ' Integer assignment rounds k/15, and the check below turns this into a ceiling. For k=7,
        ' 0.47 rounds to 0 and is raised to 1. For k=23, 1.53 rounds to 2 and stays 2. For k=0 the
        ' result is 0.
        m = k / 15
        If m * 15 < k Then
            m = m + 1
        End If

        For s = 2 To m
            ' Each copy goes after the previous one, and Excel names it with a " (n)" suffix,
            ' which getSheetName reproduces, for example s=2 gives "(2)".
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(s - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(s - 1)
            sheet = objExcel.sheets(szSheetName)
        Next

        iNumSheet = m

    End Sub


    ''' <summary>
    ''' Sheet 0 keeps the original name, and sheet n gets " (n+1)", for example 1 becomes "経理士等名簿
    ''' (2)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function


End Module
