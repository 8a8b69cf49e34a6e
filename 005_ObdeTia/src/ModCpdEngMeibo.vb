''' <summary>
''' Copies a source Excel workbook to a destination path, asking before it overwrites, and opens the
''' copy through late-bound Excel automation. It then fills the copy from keyed items read out of a
''' temp text file by getItemData. The fill first counts the data rows and copies the template sheet
''' so that there is one sheet per 20 rows. It then writes an era-formatted date and 20 rows on each
''' sheet, and puts the totals on the last sheet. The copy step and the fill loop both find sheets
''' by the names getSheetName builds, "Sheet1", "Sheet1 (2)" and so on, which match Excel's naming
''' of copied sheets.
''' </summary>
Module ModCpdEngMeibo
    ''' <summary>
    ''' Name of the template sheet, and the base that getSheetName adds copy suffixes to.
    ''' </summary>
    Private szgSheetNameOrg As String = "Sheet1"        '「Sheet1」
    Public Sub FenvovexCpdEngMeiboExOutMain()
        Dim b As MsgBoxResult
        If Not System.IO.File.Exists(szgSrcFullPath) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The existing destination is deleted first because File.Copy without an overwrite flag
        ' throws when the target already exists.
        If System.IO.File.Exists(szgDstFullPath) Then
            b = MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力")
            If b = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを削除できませんでした（" & szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        Call System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try

            '#EX ExcelのWorkbooksオブジェクトを生成
            Dim objWorkbooks As Object
            Dim objBook As Object  'Excelのブックオブジェクト
            Dim obj As Object
            Dim obj1 As Object
            Dim b2 As Boolean
            Dim iReturnVal As Integer
            Dim szReturnVal As String
            Dim objWorkbook As Object  'Excelのブックオブジェクト
            Dim objExcel As Object
            Dim i As Integer

            objExcel = CreateObject("Excel.Application")
            objWorkbooks = objExcel.workbooks

            ' Opening the workbook makes it the active one, so objExcel.sheets(...) in the fill
            ' routine resolves against this copy.
            objWorkbooks.open(szgDstFullPath)

            ' The fill routine gets True, so it makes Excel visible when it succeeds; the Quit
            ' branch below then runs only if it left early, for example on a missing temp file or
            ' an error.
            FenvovexCpdEngMeiboExOut(objExcel, True)
            If Not objExcel.visible Then
                Try
                    ' Alerts are turned off so that Quit does not stop on a save prompt for the
                    ' changed workbook.
                    objExcel.DisplayAlerts = False
                    objExcel.Quit()
                Catch
                End Try
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    Public Sub FenvovexCpdEngMeiboExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim szTmpFolder As String
        szTmpFolder = GetTmpFolder()   'デスクトップ\xml作業フォルダへの書き込みに切り替える
        AppendBackslash(szTmpFolder)
        szTmpFolder &= "tempSjis.txt"
        If Not System.IO.File.Exists(szTmpFolder) Then
            MsgBox("ファイルがありません（" & szTmpFolder & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If


        Dim sheet As Object        'Excelのシートオブジェクト
        Dim sheets As Object
        Dim sheetTmp As Object

        Dim szSheetName As String
        Dim szSheetNameOrg As String
        Dim szValue As String
        Dim iRow As Integer

        Dim iCol As Integer
        Dim iRow0 As Integer        'この行に行く（0行目に対応するシート上の行番号）
        Dim iNumSheet As Integer
        Dim iSheetCnt As Integer
        Dim iRowData As Integer     '行データのインデックス番号（Xml上の値）

        Dim iRowCntOnSheet As Integer
        Dim cul As New Globalization.CultureInfo("ja-JP", False)

        cul.DateTimeFormat.Calendar = (New Globalization.JapaneseCalendar)

        szSheetName = szgSheetNameOrg
        szSheetNameOrg = szSheetName
        Try
            ' Shapes are removed from the template before it is copied, so every copy starts
            ' without them.
            sheets = objExcel.sheets(szSheetName)
            Call DeleteAddShape(sheets)
            ' Sets iNumSheet to the number of sheets needed; the loop below fills that many, and
            ' fills at least one even when the count is 0.
            Call 必要なシート数をコピー(szTmpFolder, objExcel, sheets, iNumSheet)

            iRowData = 0
            Do
                ' Each pass fetches its sheet by name again; on later passes the name comes from
                ' getSheetName(iSheetCnt).
                sheets = objExcel.sheets(szSheetName)
                sheet = sheets
                sheet.select()

                '日付
                Dim dt0 As Date
                Dim kktext As String
                Dim culDate As New Globalization.CultureInfo("ja-JP", True)
                culDate.DateTimeFormat.Calendar = (New Globalization.JapaneseCalendar)

                dt0 = getItemData(szTmpFolder, "date")
                ' With the JapaneseCalendar, "gg" gives the era name and "y" gives the year within
                ' that era.
                kktext = dt0.ToString("ggy年M月d日", culDate)
                sheet.cells(3, "F") = ""
                ' Text format and right alignment are set before writing, so the era date
                ' stays a string.
                sheet.Range("E3").NumberFormatLocal = "@"
                sheet.Range("E3").HorizontalAlignment = xlRight
                sheet.cells(3, "E") = kktext

                ' Data rows start at sheet row 8, so 20 rows fill rows 8 to 27, directly above the
                ' totals in rows 28 to 30.
                iRow0 = 8
                iRowCntOnSheet = 0
                Do
                    '施設名称
                    szValue = "r" & iRowData & "c0"
                    szValue = getItemData(szTmpFolder, szValue)
                    sheet.Cells(iRow0, "B") = szValue

                    '部課
                    szValue = "r" & iRowData & "c1"
                    szValue = getItemData(szTmpFolder, szValue)
                    ' The department cell is written only when a value exists; otherwise the
                    ' template's content stays.
                    If szValue.Length > 0 Then
                        sheet.Cells(iRow0, "C") = szValue
                    End If


                    '役職
                    szValue = "r" & iRowData & "c2"
                    szValue = getItemData(szTmpFolder, szValue)
                    sheet.Cells(iRow0, "D") = szValue
                    sheet.Range("D" & iRow0).HorizontalAlignment = xlLeft


                    '氏名
                    szValue = "r" & iRowData & "c3"
                    szValue = getItemData(szTmpFolder, szValue)
                    sheet.Cells(iRow0, "E") = szValue

                    iRow0 += 1
                    iRowData += 1
                    iRowCntOnSheet += 1
                Loop While iRowCntOnSheet < 20

                ' iSheetCnt starts at 0, so after the first sheet it is 1 and getSheetName(1)
                ' returns "Sheet1 (2)".
                iSheetCnt += 1
                If iSheetCnt >= iNumSheet Then
                    Exit Do
                End If

                szSheetName = getSheetName(iSheetCnt) 'iSheetCnt = 1 ~
            Loop


            ' At this point sheet is the last sheet filled, so the totals appear only there.
            sheet.cells(28, "E") = getItemData(szTmpFolder, "Gokei1")   '合計
            sheet.cells(29, "E") = getItemData(szTmpFolder, "Gokei2")   '抽出対象者数
            sheet.cells(30, "E") = getItemData(szTmpFolder, "Gokei3")   '対象　精神障害


            sheet = Nothing

            If bVisible = True Then
                Call sheets.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows in the temp file and copies the template sheet until there are ceil(rows/20)
    ''' sheets, returning that count through iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iRowData As Integer
        Dim szValue As String
        Dim iNumCopy As Integer
        Dim i As Integer
        Dim iRowCntOnSheet As Integer
        Dim szSNameOrg As String
        szValue = ""
        szSNameOrg = ""
        iRowCntOnSheet = 0

        iRowData = 0
        Do
            szValue = "r" & iRowData & "c0"
            ' Stops at the first missing r{n}c0 key; every row before it is counted, empty names included.
            If Not existItemData(szFnameSjis, szValue) Then
                Exit Do
            End If
            szValue = getItemData(szFnameSjis, szValue)
            If szValue.Length > 0 Then
                iRowCntOnSheet += 1
            End If
            iRowData += 1
        Loop
        iRowCntOnSheet = iRowData

        ' Rounds up to whole sheets. For 45 rows, CInt(2.25) is 2 and 40 < 45 adds one, giving 3.
        ' For 50 rows, CInt(2.5) rounds to even 2 and then becomes 3. For 0 rows the result is 0
        ' and no copies are made.
        iNumCopy = CInt(iRowCntOnSheet / 20)
        If iNumCopy * 20 < iRowCntOnSheet Then
            iNumCopy += 1
        End If

        For i = 2 To iNumCopy

            ' The copy goes right after the current sheet; sheet is then pointed at the new copy,
            ' so the next copy follows it and the sheets stay in order.
            sheet.Copy(after:=sheet)

            ' getSheetName(i - 1) gives "Sheet1 (i)", the name Excel assigns to the i-th sheet.
            szSNameOrg = getSheetName(i - 1)
            System.Threading.Thread.Sleep(100)
            szSNameOrg = getSheetName(i - 1)

            sheet = objExcel.sheets(szSNameOrg)
        Next

        iNumSheet = iNumCopy
    End Sub
    ''' <summary>
    ''' Maps 0 to the template name and n to "Sheet1 (n+1)"; Trim turns the number into text.
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function

End Module
