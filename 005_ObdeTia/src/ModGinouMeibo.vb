' Fills an Excel roster from name/value pairs held in a Shift_JIS temp file.
' FenvovexGinouMeiboExOutMain copies the source workbook to the destination path, opens the copy
' in a late-bound Excel and hands it to FenvovexGinouMeiboExOut. That routine removes KCSHAPE
' shapes from the template sheet, lets 必要なシート数をコピー count the data rows and clone the template
' until there is a sheet per 18 rows, then walks the sheets in order writing the date, 18 rows of
' six columns each and, on the last sheet, three totals. Sheets are found by name through
' getSheetName, which must match the names Excel gives to copies of Sheet1.
Imports System.IO
Imports System.Globalization
Imports System.Runtime.InteropServices.Marshal

#Disable Warning BC42105 ' 関数は値についてすべてのパスを返すわけではありません。
#Disable Warning BC42105 ' 関数は値についてすべてのパスを返すわけではありません。
Module ModGinouMeibo
    ''' <summary>
    ''' Name of the template sheet; every copy is looked up by a name derived from it, so renaming
    ''' the template sheet means changing this value.
    ''' </summary>
    Dim szgSheetNameOrg As String = "Sheet1"

    ''' <summary>
    ''' 変更履歴をエクセルに出力するメイン
    ''' </summary>
    ''' <remarks>
    ''' 2013.06.08　作成
    ''' </remarks>
    Public Sub FenvovexGinouMeiboExOutMain()
        ' 元になるエクセルファイルが存在しない場合は終了する
        If File.Exists(ModMain.szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", 64)
            Exit Sub
        End If

        ' もしすでにファイルが存在していたら上書きするか調べる
        If File.Exists(ModMain.szgDstFullPath) = True Then
            Dim RetcodeYesNoCancel As Microsoft.VisualBasic.MsgBoxResult
            RetcodeYesNoCancel = MsgBox("すでにファイルがあります。上書きしていいですか？", 1, "エクセル出力")
            If RetcodeYesNoCancel = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                File.Delete(ModMain.szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした（" & ModMain.szgDstFullPath & "）", 64, "エクセル出力")
                Exit Sub
            End Try
        End If

        ' 元になるエクセルファイルを指定したファイルにコピーする
        System.IO.File.Copy(ModMain.szgSrcFullPath, ModMain.szgDstFullPath)

        Dim objExcel As Object = Nothing
        Try
            ' Any failure while starting Excel, opening the copy or filling it ends in this Catch
            ' with one general message.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(ModMain.szgDstFullPath)

            ' エクセルを開く
            FenvovexGinouMeiboExOut(objExcel, True)

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

        ' 表示されなかったエクセルは終了させる
        If objExcel IsNot Nothing Then
            Try
                If CBool(objExcel.Visible) = False Then
                    objExcel.DisplayAlerts = False
                    objExcel.Quit()
                    ReleaseComObject(objExcel)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' 指定したエクセルに変更履歴を出力する
    ''' </summary>
    ''' <param name="objExcel">エクセルオブジェクト</param>
    ''' <remarks>
    ''' 2013.06.08　作成
    ''' </remarks>
    Public Sub FenvovexGinouMeiboExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' GetTmpFolder already ends with a backslash, so AppendBackslash changes nothing and the
        ' data file is tempSjis.txt in the product's temp folder.
        Dim szFnameSjis As String = GetTmpFolder()
        Dim szTmp As String

        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis + "tempSjis.txt"

        ' 一時ファイルがなければ終了する
        If File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", 64, "エクセル出力")
            Exit Sub
        End If

        ' ワークシート名　Sheet1 とする
        Dim sTmpNmaeMOto As String = szgSheetNameOrg
        Dim sheet As Object = Nothing
        Dim szValue As String = ""
        Dim iRow As Integer = 0
        Dim iAllSheetCount As Integer = 0
        Dim iSheetCount As Integer = 0
        Dim iGroupNoBangou As Integer = 0
        Dim iRowData As Integer = 0
        Dim iCount As Integer = 0

        '日付データを日本の日時表現にする
        Dim jpnYearMonthDay As New System.Globalization.CultureInfo("ja-JP", False)
        jpnYearMonthDay.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            ' Shapes are removed before the sheets are copied, so the copies start without them as
            ' well.
            sheet = objExcel.sheets(sTmpNmaeMOto)
            ' 図形を削除する
            DeleteAddShape(sheet)

            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iAllSheetCount)

            ' iRowData keeps counting across sheets, so sheet k gets data rows 18k to 18k+17; the
            ' second sheet starts at key r18c0.
            iRowData = 0
            Do
                ' ワークシートを選択する
                sheet = objExcel.sheets(sTmpNmaeMOto)

                ' ワークシートを選択する
                With sheet
                    .select()

                    ' 日付をセットする
                    Dim jpnYearMonthDay2 As New System.Globalization.CultureInfo("ja-JP", True)
                    jpnYearMonthDay2.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                    ' The text is converted to a date on assignment; a missing or unreadable date
                    ' throws and ends the fill in the Catch below.
                    Dim dtTmp As DateTime = getItemData(szFnameSjis, "date")
                    ' With JapaneseCalendar, gg prints the era name and y the year within that
                    ' era.
                    Dim sTmpDay As String = dtTmp.ToString("ggy年M月d日", jpnYearMonthDay2)

                    '和暦で出力されるよう設定
                    .cells(3, "H") = ""
                    ' The text format "@" keeps Excel from reparsing the era string as a date.
                    .Range("G3").NumberFormatLocal = "@"
                    .Range("G3").HorizontalAlignment = xlRight
                    .cells(3, "G") = sTmpDay


                    iRow = 8
                    iGroupNoBangou = 0
                    ' Runs 18 times per sheet, filling rows 8 to 25 from keys c0 to c5 into
                    ' columns B to G, and each row costs six full scans of the data file.
                    Do
                        ' A
                        szValue = "r" & iRowData & "c0"
                        szValue = getItemData(szFnameSjis, szValue)
                        .Cells(iRow, "B") = szValue

                        ' B
                        szValue = "r" & iRowData & "c1"
                        szValue = getItemData(szFnameSjis, szValue)
                        ' Column C is written only when its value is non-empty, so template text
                        ' there is kept; the other columns are always written and so are cleared
                        ' by an empty value.
                        If szValue.Length > 0 Then
                            .Cells(iRow, "C") = szValue
                        End If

                        ' C
                        szValue = "r" & iRowData & "c2"
                        szValue = getItemData(szFnameSjis, szValue)
                        .Cells(iRow, "D") = szValue
                        .Range("D" & iRow).HorizontalAlignment = xlLeft

                        ' D
                        szValue = "r" & iRowData & "c3"
                        szValue = getItemData(szFnameSjis, szValue)
                        .Cells(iRow, "E") = szValue
                        .Range("E" & iRow).HorizontalAlignment = xlLeft

                        ' E
                        szValue = "r" & iRowData & "c4"
                        szValue = getItemData(szFnameSjis, szValue)
                        .Cells(iRow, "F") = szValue
                        .Range("F" & iRow).HorizontalAlignment = xlCenter

                        ' F
                        szValue = "r" & iRowData & "c5"
                        szValue = getItemData(szFnameSjis, szValue)
                        .Cells(iRow, "G") = szValue
                        .Range("G" & iRow).HorizontalAlignment = xlCenter

                        iRow = iRow + 1
                        iRowData = iRowData + 1
                        iGroupNoBangou = iGroupNoBangou + 1
                    Loop While iGroupNoBangou < 18


                    iCount = iCount + 1
                    ' With no data rows iAllSheetCount is 0, yet the first sheet has already been
                    ' filled with empty values when this test ends the loop.
                    If iCount >= iAllSheetCount Then
                        Exit Do
                    Else
                        sTmpNmaeMOto = getSheetName(iCount)
                    End If

                End With

            Loop

            ' sheet still holds the last sheet filled, so the totals go only there, in row 26 just
            ' below the data rows, each with the （人） suffix even when its value is empty.
            With sheet
                ' 合計をとる
                szTmp = getItemData(szFnameSjis, "Gokei1") + "（人）"
                .cells(26, "C") = szTmp
                szTmp = getItemData(szFnameSjis, "Gokei2") + "（人）"
                .cells(26, "F") = szTmp
                szTmp = getItemData(szFnameSjis, "Gokei3") + "（人）"
                .cells(26, "G") = szTmp
            End With


            ' 最後にシートをアクティブにする
            If (bVisible = True) Then
                sheet.activate()

                ' 見えるようにする
                objExcel.visible = True
            End If

            Exit Sub
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' ひな型シートから必要なシートをコピーする
    ''' </summary>
    ''' <param name="szFnameSjis">室データを登録している一時ファイル</param>
    ''' <param name="objExcel">エクセルオブジェクト</param>
    ''' <param name="sheet">処理したいシート</param>
    ''' <param name="iNumSheet">シートの枚数</param>
    ''' <remarks></remarks>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim iCount As Integer = 0
        Dim iSheetCount As Integer = 0
        Dim iKosuu As Integer = 0
        Dim szValue As String = ""
        Dim szSheetName As String = ""
        Dim sTmpNmaeMOto As String = szgSheetNameOrg


        ' 合計個数をもとめる
        iCount = 0
        Do
            szValue = "r" & iCount & "c0"
            If existItemData(szFnameSjis, szValue) = False Then
                Exit Do
            End If

            szValue = getItemData(szFnameSjis, szValue)
            If szValue.Length > 0 Then
                iKosuu = iKosuu + 1
            End If

            iCount = iCount + 1
        Loop

        '枚数をもとめる
        iSheetCount = iKosuu / 18
        If (iSheetCount * 18) < iKosuu Then
            iSheetCount = iSheetCount + 1
        End If

        ' Each pass copies the current sheet right after itself and fetches the copy by the name
        ' Excel gives it, Sheet1 (2), Sheet1 (3) and so on, so copies stay in order; all copying
        ' happens before data is written, so every copy is an unfilled template.
        For i = 2 To iSheetCount
            ' 末尾にシートをコピーする
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(i - 1)

            ' シートを選択しなおす
            System.Threading.Thread.Sleep(100)
            sTmpNmaeMOto = getSheetName(i - 1)
            sheet = objExcel.sheets(sTmpNmaeMOto)
        Next


        ' Passed back through ByRef so the caller knows how many sheets to walk.
        iNumSheet = iSheetCount
    End Sub

    ''' <summary>
    ''' シート名を取得する
    ''' </summary>
    ''' <param name="iSheetNo">シート番号</param>
    ''' <returns>シート番号</returns>
    ''' <remarks></remarks>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        ' Index 0 is the template itself and index n the n-th copy, so 1 gives Sheet1 (2) and 2
        ' gives Sheet1 (3).
        If iSheetNo = 0 Then
            Return szgSheetNameOrg
        Else
            Return szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function


End Module

#Enable Warning BC42105 ' 関数は値についてすべてのパスを返すわけではありません。
#Enable Warning BC42105 ' 関数は値についてすべてのパスを返すわけではありません。
