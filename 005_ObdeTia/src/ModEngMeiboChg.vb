''' <summary>
''' Fills a copy of an Excel template with change records read from a temporary key/value text file,
''' thirty records per worksheet. The entry sub copies the source workbook to the destination path,
''' opens it through late-bound Excel automation and passes the application object to the filling
''' sub, which can also be called with a workbook that is already open. Filling first clears added
''' shapes and duplicates the base sheet so there is one sheet per page. It then walks source rows
''' by keys of the form r&lt;row&gt;c&lt;column&gt;, writing header cells once per sheet and two
''' worksheet rows per record. Both steps derive sheet names from the same base name, so they must
''' agree on the naming scheme.
''' </summary>
Module ModEngMeiboChg
    Private szgSheetNameOrg As String = "sheet1"

    Public Sub FenvovexEngMeiboExOutMainChg()
        '警甲　状況入力一覧表　をチェンジ
        If Not (System.IO.File.Exists(szgSrcFullPath)) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The destination is deleted first because File.Copy without overwrite fails when the
        ' target exists; a cancelled prompt or a failed delete ends the run before anything is
        ' copied.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then Exit Sub
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした（" & szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        'ファイルをコピーし
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        'エクセル出力
        Dim objExcel As Object = Nothing
        ' If starting Excel, opening the copy or filling fails, Excel is quit so no hidden
        ' instance stays running; the copied file remains on disk.
        Try

            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)

            ' True makes the filling sub show Excel when it finishes and quit Excel on its own
            ' errors.
            FenvovexEngMeiboExOutChg(objExcel, True)

        Catch excpt As Exception
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' objExcel must already have the workbook open, with a sheet named by the base sheet name.
    ''' When bVisible is False the caller keeps ownership of Excel: errors are reported, but Excel
    ''' is neither quit nor shown.
    ''' </summary>
    Public Sub FenvovexEngMeiboExOutChg(ByRef objExcel As Object, ByVal bVisible As Boolean)
        '英字ネーム　をチェンジ
        Dim szFnameSjis As String = ""
        szFnameSjis = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"

        If Not (System.IO.File.Exists(szFnameSjis)) Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            If bVisible Then QuitExcel(objExcel)
            Exit Sub
        End If

        Dim szSheetName As String = szgSheetNameOrg
        Dim sheet As Object = Nothing
        Dim szLine As String = ""
        Dim i As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim iRowExcel As Integer = 0
        Dim iStartLineNo As Integer = 0
        Dim iRowNumPerPage As Integer = 0
        Dim iRow As Integer = 0
        Dim szCodeOld As String = ""
        Dim szCodeNew As String = ""
        Dim szMeishoOld As String = ""
        Dim szMeishoNew As String = ""

        'プロバイダの設定(これがないと和暦が文字化けする)
        Dim myProvider As New System.Globalization.CultureInfo("ja-JP", False)
        myProvider.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            sheet = objExcel.sheets(szSheetName)

            'シェイプ削除
            DeleteAddShape(sheet)

            '必要なシート数をコピー
            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iSheetNum)

            ' iRowExcel counts source rows in the data file, not worksheet rows, and keeps
            ' counting from one sheet to the next.
            iRowExcel = 0   'エクセルの行数

            Do
                sheet = objExcel.sheets(szSheetName)

                With sheet
                    .select()

                    '和暦の設定
                    Dim myProvider2 As New System.Globalization.CultureInfo("ja-JP", True)
                    myProvider2.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

                    '表面データ(エプロン)の出力
                    '局名番号
                    .Cells(2, "O") = getItemData(szFnameSjis, "kyokaNo2")

                    '期間
                    .Cells(4, "O") = getWareki(szgKimatubi, 1)

                    '新会社名
                    .Cells(4, "BC") = getItemData(szFnameSjis, "sinCorp")

                    '新代表者名
                    .Cells(5, "BC") = getItemData(szFnameSjis, "sinDaiName")

                    ' Each record takes two worksheet rows, so records go to rows 11, 13, 15 and
                    ' so on, up to 30 per sheet, the last at row 69.
                    iStartLineNo = 11
                    iRowNumPerPage = 0
                    Do
                        szLine = "r" & CStr(iRowExcel) & "c" & "15"
                        ' The first missing r<n>c15 key marks the end of the data and leaves both
                        ' loops at once, skipping the move to the next sheet.
                        If Not (existItemData(szFnameSjis, szLine)) Then GoTo EXIT_LOOP
                        szLine = getItemData(szFnameSjis, szLine)

                        '内容 は useKubun で (J列)
                        If szLine.IndexOf("追加") >= 0 Then
                            '追加
                            .Cells(iStartLineNo, "J") = "追加"
                        ElseIf szLine.IndexOf("変更") >= 0 Then
                            '変更
                            .Cells(iStartLineNo, "J") = "変更"
                        ElseIf szLine.IndexOf("有効期限") >= 0 Then
                            '有効期限
                            .Cells(iStartLineNo, "J") = "有効期限の記載あり"
                        Else
                            ' A row whose column 15 has none of the three markers is skipped: the
                            ' source index advances but the per-page count does not, so it uses no
                            ' worksheet rows.
                            iRowExcel = iRowExcel + 1
                            Continue Do
                        End If

                        '整理番号
                        iRow = Int(iRowExcel / 30) + 1
                        ' This number comes from the source row index, not from the count of
                        ' written records: source row 31 gives Int(31/30)+1 = 2.
                        .Cells(iStartLineNo, "B") = CStr(iRow)

                        '番号
                        iRow = iRowExcel Mod 30
                        ' From the same index, source row 31 gives 31 Mod 30 + 1 = 2.
                        .Cells(iStartLineNo, "F") = CStr(iRow + 1)

                        '旧複番
                        szLine = "r" & CStr(iRowExcel) & "c" & "2"
                        szLine = getItemData(szFnameSjis, szLine)
                        If szLine.Length > 0 Then .Cells(iStartLineNo, "P") = szLine

                        '旧会社名
                        szLine = "r" & CStr(iRowExcel) & "c" & "6"
                        szMeishoOld = getItemData(szFnameSjis, szLine)
                        ' Columns 6 and 9 hold a three-character code followed by a name. getCode
                        ' and getMeisho split the value, and both parts are empty when it is four
                        ' characters or shorter.
                        szCodeOld = getCode(szMeishoOld)
                        szMeishoOld = getMeisho(szMeishoOld)

                        '新会社名
                        szLine = "r" & CStr(iRowExcel) & "c" & "9"
                        szMeishoNew = getItemData(szFnameSjis, szLine)
                        szCodeNew = getCode(szMeishoNew)
                        szMeishoNew = getMeisho(szMeishoNew)

                        '統廃合前会社名
                        szLine = ""
                        ' When both names exist they are stacked on two lines in one cell;
                        ' otherwise the one present is written, or an empty string clears the
                        ' cell. The codes below follow the same rule.
                        If szMeishoOld.Length > 0 And szMeishoNew.Length > 0 Then
                            szLine = szMeishoOld & vbCrLf & szMeishoNew
                        ElseIf szMeishoOld.Length > 0 Then
                            szLine = szMeishoOld
                        ElseIf szMeishoNew.Length > 0 Then
                            szLine = szMeishoNew
                        End If
                        .Cells(iStartLineNo, "V") = szLine
                        .Cells(iStartLineNo, "AP") = szLine

                        'コード
                        szLine = ""
                        If szCodeOld.Length > 0 And szCodeNew.Length > 0 Then
                            szLine = szCodeOld & vbCrLf & szCodeNew
                        ElseIf szCodeOld.Length > 0 Then
                            szLine = szCodeOld
                        ElseIf szCodeNew.Length > 0 Then
                            szLine = szCodeNew
                        End If
                        .Cells(iStartLineNo, "BJ") = szLine
                        .Cells(iStartLineNo, "BP") = szLine

                        iStartLineNo = iStartLineNo + 2
                        iRowExcel = iRowExcel + 1
                        iRowNumPerPage = iRowNumPerPage + 1
                    Loop While iRowNumPerPage < 30
                End With

                'データ
                i = i + 1
                ' iSheetNum comes from the copying step, so filling stops after the last sheet
                ' that step created.
                If i >= iSheetNum Then Exit Do
                szSheetName = getSheetName(i)
            Loop
EXIT_LOOP:

            '保存はエクセル以外で行う
            If bVisible Then
                ' Only when bVisible is set is the last sheet written activated and Excel shown;
                ' nothing is saved here.
                sheet.activate()
                objExcel.visible = True
            End If

        Catch excpt As Exception
            If bVisible Then QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text from the fifth character on. If that text ends with 点, its last three
    ''' characters are removed. Input of four characters or fewer gives an empty string.
    ''' </summary>
    Private Function getMeisho(ByVal szTmp As String) As String
        getMeisho = ""
        If szTmp.Length > 4 Then
            getMeisho = szTmp.Substring(4)
            If getMeisho.Substring(getMeisho.Length - 1) = "点" Then
                getMeisho = getMeisho.Substring(0, getMeisho.Length - 3)
            End If
        End If
    End Function

    Private Function getCode(ByVal szTmp As String) As String
        '"028     株式会社　空調サービス"
        getCode = ""
        If szTmp.Length > 4 Then
            ' Takes only the first three characters; the fourth is treated as a separator, and
            ' getMeisho drops it too.
            getCode = szTmp.Substring(0, 3)
        End If
    End Function

    ''' <summary>
    ''' Counts records with the same three markers the filling loop uses, so the sheet count matches
    ''' the pages that loop fills. iNumSheet returns the page count, and sheet ends up pointing at
    ''' the last copy.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim r As Integer = 0
        Dim i As Integer = 0
        Dim iNumRecord As Integer = 0
        Dim iNumPage As Integer = 0
        Dim szHeader As String = ""
        Dim szSheetName As String = ""

        'レコード件数を探し
        iNumRecord = 0
        r = 0
        Do
            szHeader = "r" & CStr(r) & "c" & "15"
            If Not (existItemData(szFnameSjis, szHeader)) Then
                Exit Do
            End If
            szHeader = getItemData(szFnameSjis, szHeader)
            If szHeader.IndexOf("追加") >= 0 Then
                iNumRecord = iNumRecord + 1
            ElseIf szHeader.IndexOf("変更") >= 0 Then
                iNumRecord = iNumRecord + 1
            ElseIf szHeader.IndexOf("有効期限") >= 0 Then
                iNumRecord = iNumRecord + 1
            End If
            r = r + 1
        Loop

        ' CInt rounds half to even, so the check below turns the result into a ceiling. For
        ' example, 45 records give 1.5, which rounds to 2 and is kept; 75 give 2.5, which rounds
        ' to 2 and is raised to 3; 31 give 1, which is raised to 2.
        iNumPage = CInt(iNumRecord / 30)
        If (iNumPage * 30) < iNumRecord Then
            iNumPage = iNumPage + 1
        End If

        ' Page 1 is the base sheet itself, so copies start at page 2; zero or one page creates no
        ' copies.
        For i = 2 To iNumPage
            'シートをコピー　（さいごに名称の変更はおこらなかった(エラーも)
            sheet.Copy(after:=sheet)

            szSheetName = getSheetName(i - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(i - 1)
            ' Each new copy is looked up by the name Excel is expected to give it (sheet1 (2),
            ' sheet1 (3), and so on). The next copy is taken from that sheet and placed after it,
            ' so the sheets stay in order.
            sheet = objExcel.sheets(szSheetName)
        Next

        iNumSheet = iNumPage
    End Sub

    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            ' Index 0 is the base sheet; index n maps to the base name plus " (n+1)", so 1 gives
            ' "sheet1 (2)".
            getSheetName = szgSheetNameOrg & " (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
    End Function

End Module
