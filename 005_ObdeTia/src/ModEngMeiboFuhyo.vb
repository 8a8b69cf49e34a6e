' Fills a copy of an Excel template with staff roster rows read from a temporary text file looked
' up by key through getItemData, using late-bound Excel automation. FenvovexEngMeiboFuhyoExOutMain
' prepares the destination copy, starts Excel and opens the copy. The fill routine counts the
' entries and clones the template sheet once for each 30 entries. It then walks the sheets in
' order, writing 30 entries per sheet, two rows apart. Sheet names come from getSheetName and must
' match the names of the clones, and SetStrCol spreads the page number one digit per cell.
Option Strict Off
Option Explicit On

Module ModEngMeiboFuhyo
    ''' <summary>
    ''' Template sheet name; getSheetName returns it for sheet 0 and adds " (n)" to it for the
    ''' clones.
    ''' </summary>
    Const szgSheetNameOrg = "技術職員名簿付表（様式第２号）"
    ''' <summary>
    ''' Order matters: check the template, confirm and delete any old output, then File.Copy, which
    ''' would throw if the destination still existed; the fill then works on the copy, never on the
    ''' template.
    ''' </summary>
    Public Sub FenvovexEngMeiboFuhyoExOutMain()
        Dim objExcel As Object = Nothing

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        '保存ファイルがすでにあるときは、上書きチェック
        If System.IO.File.Exists(szgDstFullPath) Then
            ' Cancel leaves the existing file untouched; OK deletes it so the copy below can be
            ' created.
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
        'ひな型をコピー
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Try
            ' CreateObject binds late, so a machine without Excel fails here and ends up in the
            ' Catch.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            'エクセル出力
            ExOut兵庫県技術職員名簿付表(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        Finally
            ' Excel is only left running when the output was shown to the user.
            If objExcel IsNot Nothing AndAlso CBool(objExcel.visible) = False Then
                Try
                    objExcel.DisplayAlerts = False
                    objExcel.Quit()
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objExcel)
                Catch
                End Try
                objExcel = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Entries are numbered from 0 across sheets, and sheet n holds entries 30n to 30n+29; entry
    ''' 37, for example, lands on the second sheet in slot 7, row 13 + 7*2 = 27.
    ''' </summary>
    Private Sub ExOut兵庫県技術職員名簿付表(ByRef objExcel As Object, bVisible As Boolean)

        '********************************************
        '   変数の定義
        '********************************************
        Dim szStfFname As String    'データ元
        Dim xlSheet As Object       'エクセルシートオブジェクト
        Dim szData As String        '汎用変数
        'シート操作用変数
        Dim szSheetName As String   'シート名

        Dim iRowCur As Integer      'シートの現在の行数
        Dim iRowCnt As Integer      'データの通し番号

        Dim iDataTotal As Integer 'データの人数
        Dim iSheetTotal As Integer '必要なシートの枚数'
        Dim iSheetCnt As Integer    'シートの現在の枚数
        Dim iItemNo As Integer      '複数行の人数分の変数（１ページで人数の２倍のデータがセットされている）
        Dim i As Integer

        ' Data source is the temp folder, with a trailing backslash ensured, plus tempSjis.txt.
        szStfFname = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szStfFname)
        szStfFname = szStfFname & "tempSjis.txt"

        '********************************************
        '   データがない場合 終了
        '********************************************
        If System.IO.File.Exists(szStfFname) = False Then
            MsgBox("ファイルがありません（" & szStfFname & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        '***************
        '   初期化
        '***************
        szSheetName = szgSheetNameOrg
        xlSheet = Nothing
        szData = ""
        iRowCur = 0
        iRowCnt = 0
        iDataTotal = 0
        iSheetCnt = 0
        iItemNo = 0
        Try
            ' Must be the untouched template sheet: DeleteAddShape runs on it before cloning, so
            ' whatever it changes carries into every clone, and the copy call sets iSheetTotal.
            xlSheet = objExcel.sheets(szSheetName)
            'シェイプを削除
            ModExcel.DeleteAddShape(xlSheet)
            必要なシート数をコピー(szStfFname, objExcel, xlSheet, iSheetTotal)
            ' Runs at least once: with no entries iSheetTotal is 0, the first sheet is still
            ' processed and the check after the first pass ends the loop.
            Do While (True)
                'シート内の出力位置を初期化して下さい。
                iRowCur = 13
                ' Fetched again by name on each pass because the copy routine left xlSheet
                ' pointing at the last clone.
                xlSheet = objExcel.sheets(szSheetName)
                '******************************
                '申請日
                '******************************
                szData = "sinsei"
                szData = getItemData(szStfFname, szData)
                ' Empty values are skipped throughout, so the template's own cell content stays
                ' where no data exists.
                If szData.Length > 0 Then
                    xlSheet.Cells(5, "W") = szData
                End If
                ' Each page-number cell on row 5 is merged with the row below and centered before
                ' the digits are written.
                xlSheet.Range("M5:M6").MergeCells = True
                xlSheet.Range("O5:O6").MergeCells = True
                xlSheet.Range("Q5:Q6").MergeCells = True
                xlSheet.Range("M5").HorizontalAlignment = xlCenter
                xlSheet.Range("O5").HorizontalAlignment = xlCenter
                xlSheet.Range("Q5").HorizontalAlignment = xlCenter
                '*******************************
                '   頁番号
                '*******************************
                szData = iSheetCnt + 1
                szData = szData.PadLeft(3, "0")
                SetStrCol(xlSheet, szData, "M", 5, 0, 3, 2)

                ' 30 slots per sheet, on rows 13, 15, and so on up to 71.
                For i = 0 To 29
                    iItemNo = i + iSheetCnt * 30

                    'col0で登録番号、col1で名前、col2で生年月日(和暦）
                    szData = "k" & iItemNo & "c0"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "C") = szData
                    End If

                    szData = "k" & iItemNo & "c1"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        ' Spaces are removed only for fields 1, 2, 6 and 7.
                        xlSheet.Cells(iRowCur, "F") = szData.Replace(" ", "")
                    End If

                    szData = "k" & iItemNo & "c2"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "M") = szData.Replace(" ", "")
                    End If

                    szData = "k" & iItemNo & "c3"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "T") = szData
                    End If

                    szData = "k" & iItemNo & "c4"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "U") = szData
                    End If

                    szData = "k" & iItemNo & "c5"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "V") = szData
                    End If

                    szData = "k" & iItemNo & "c6"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        ' Field 6 also gets the suffix "まで " after its spaces are removed.
                        xlSheet.Cells(iRowCur, "W") = szData.Replace(" ", "") & "まで "
                    End If

                    szData = "k" & iItemNo & "c7"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "Y") = szData.Replace(" ", "")
                    End If

                    szData = "k" & iItemNo & "c8"
                    szData = getItemData(szStfFname, szData)
                    If szData.Length > 0 Then
                        xlSheet.Cells(iRowCur, "AA") = szData
                        xlSheet.Range("AA" & iRowCur).HorizontalAlignment = xlCenter
                    End If

                    iRowCnt = iRowCnt + 1
                    iRowCur = iRowCur + 2
                Next
                iSheetCnt = iSheetCnt + 1
                ' iSheetTotal comes from the copy routine, so the loop stops after the last clone.
                If iSheetCnt >= iSheetTotal Then
                    Exit Do
                End If
                ' The next pass targets the next clone; an iSheetCnt of 1 gives the name ending in
                ' " (2)".
                szSheetName = getSheetName(iSheetCnt)
            Loop
            ' Showing Excel here is what keeps it running in the caller's Finally.
            If bVisible Then
                xlSheet.activate
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub


    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim szItemPrefix As String
        Dim szSheetName As String

        szItemPrefix = ""
        szSheetName = ""

        i = 0
        ' Counting stops at the first missing "k{i}c1" key, so the count is the number of
        ' consecutive entries from 0.
        Do While True
            ' Only field 1 is tested, so an entry without field 1 ends the count even if later
            ' entries exist.
            szItemPrefix = "k" & i & "c" & 1
            If existItemData(szFnameSjis, szItemPrefix) = False Then
                Exit Do
            End If
            i = i + 1
        Loop

        ' "/" divides in floating point and the Integer assignment rounds half to even, so the
        ' check below completes a ceiling: 45 gives 1.5, then 2, and stays 2; 75 gives 2.5, then
        ' 2, and 60 < 75 makes it 3; 40 gives 1, then 2; 0 gives 0, so no copies are made.
        k = (i / 30)
        If k * 30 < i Then
            k = k + 1
        End If
        ' Each copy is placed after the current sheet, and sheet then moves to the new copy by the
        ' name getSheetName builds for j-1, so the clones follow the template in the order (2),
        ' (3) and so on.
        For j = 2 To k
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(j - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(j - 1)
            sheet = objExcel.sheets(szSheetName)
        Next
        ' The sheet count goes back to the caller through ByRef.
        iNumSheet = k
    End Sub

    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        'この関数は縦に文字を並べる（西暦年号の表示等）
        '縦に文字を並べる場合は　iRow1 と iRow2の間に iColNum分の文字が全角で 入ることになる　iRow1とiRow2の間隔＝ｉColNum * iColStep に注意
        'sheetに文字szStrを入れる　左上の座標がsheet.cells(iRow1,szCol)に入る
        '入り方は縦か横か？　縦に入る場合は下のセルの座標がsheet.cells(iRow2,szCol)になり
        'その間に全角でiColNum入り、その間隔はスペース（セル請い）を開けることになる
        'iRow2を０にした場合は１文字ずつ入れる

        Dim i As Long
        Dim szDataPart As String
        Dim szRange As String
        Dim xlSheet As Object = sheet

        ' The first iColNum characters go on iRow1; a shorter string writes blanks into the
        ' remaining cells, overwriting what was there.
        For i = 1 To iColNum
            If Len(szStr) >= i Then
                szDataPart = Mid(szStr, i, 1)
            Else
                szDataPart = ""
            End If
            ' The column is GetSzCol applied to szCol with offset (i-1)*iColStep, and Trim turns
            ' the Long row into text.
            szRange = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
            xlSheet.Range(szRange).Value = szDataPart
        Next
        ' The second row takes characters iColNum+1 to 2*iColNum; when iRow2 is 0, characters
        ' beyond iColNum are dropped.
        If iRow2 <> 0 Then
            For i = 1 To iColNum
                If Len(szStr) >= i + iColNum Then
                    szDataPart = Mid(szStr, i + iColNum, 1)
                Else
                    szDataPart = ""
                End If
                szRange = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                xlSheet.Range(szRange).Value = szDataPart
            Next
            xlSheet = Nothing
        End If

    End Sub

    '***************************
    '   シート名を返す
    '   iSheetNo : シート番号
    '***************************
    Private Function getSheetName(iSheetNo As Integer) As String

        ' Index 0 is the template itself; index n maps to " (n+1)", so the first clone is numbered
        ' 2.
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = "技術職員名簿付表（様式第２号） (" & Trim(iSheetNo + 1) & ")"
        End If

    End Function

End Module
