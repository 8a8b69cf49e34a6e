''' <summary>
''' Fills a construction-history form in Excel from keyed values that getItemData reads out of
''' tempSjis.txt in the temp folder. The public entry copies the template workbook to the
''' destination path, starts Excel by late binding and opens the copy. It then hands off to
''' 工事経歴書ExOut, which first clones the template sheet so there is one sheet per 13 records. It fills
''' each sheet's rows and its subtotals, then writes file-wide totals on the last sheet and shows
''' Excel. Option marks are oval shapes from drawCircleExe, which depends on the shared flag
''' bgPrintImage and the shared counter igKousinShpNum.
''' </summary>
Module ModKojikeirekiKyoto

    ''' <summary>
    ''' Excel enum values are written out as numbers because Excel is reached only through
    ''' late-bound Object calls.
    ''' </summary>
    Const xlCenter = -4108
    Const xlRight = -4152
    Const xlLeft = -4131

    Const XlEdgeBottom = 9
    Const xlContinuous = 1

    ''' <summary>
    ''' Name of the template sheet in the source workbook; getSheetName derives every later sheet
    ''' name from it.
    ''' </summary>
    Const szgSheetNameOrg As String = "様式第2号"

    ''' <summary>
    ''' Entry point: prepares the output workbook from the template and runs the export on it.
    ''' </summary>
    Public Sub 工事経歴書京都府ExOutMain()

        Dim objExcel
        Dim bVisible As Boolean


        ' Without the template nothing is copied and Excel is never started.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            ' An existing destination is deleted only after the user confirms; Cancel leaves it
            ' untouched. A failure in the delete or the copy ends in the Catch below.
            If System.IO.File.Exists(szgDstFullPath) Then
                If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                    Exit Sub
                Else
                    System.IO.File.Delete(szgDstFullPath)
                End If
            End If
            System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Catch ex As Exception
            MsgBox("ファイルを上書きできませんでした（" & szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End Try

        ' The value is always True here, so a successful run makes Excel visible and leaves it
        ' open for the user.
        bVisible = True
        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            工事経歴書ExOut(objExcel, bVisible)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        Finally
            ' Only an instance that never became visible is quit, which means the export failed
            ' first. Alerts are switched off so that Quit does not stop on a save prompt.
            If objExcel IsNot Nothing AndAlso Not objExcel.visible Then
                objExcel.DisplayAlerts = False
                objExcel.Quit()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Needs the workbook already open in objExcel. Reads every value by key from the temp file and
    ''' writes 13 records per sheet, subtotals on each sheet and grand totals on the last one.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)


        Dim iRow As Integer
        Dim iItemNo As Integer

        Dim szFNameSjis As String

        Dim r_occ As Integer

        Dim szBuf As String
        Dim szBuf2 As String
        Dim szKojiShurui As String
        Dim szTachiba As String

        Dim szSheet As String
        Dim objSheet

        Dim iSheetNumOutput As Integer
        Dim iSheetNumCnt As Integer

        Dim szAddr As String

        Dim szUchiGaiku As String
        Dim szYosanTaniShu As String
        Dim iGokeiJoho As Integer

        Dim TotalKingaku As Decimal
        Dim TotalKingakuUci As Decimal
        Dim TotalKingakuMoto As Decimal
        Dim TotalKingakuMotoUci As Decimal


        ' The data file must already exist in the temp folder; without it nothing in the workbook
        ' is changed.
        szFNameSjis = GetTmpFolder()
        AppendBackslash(szFNameSjis)
        szFNameSjis = szFNameSjis & "tempSjis.txt"
        If System.IO.File.Exists(szFNameSjis) = False Then
            MsgBox("ファイルがありません（" & szFNameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        'エクセル
        szSheet = szgSheetNameOrg


        Try


            ' The sheet is passed ByRef to the copy routine, which leaves it pointing at the last
            ' copy. That is why the loop fetches each sheet again by name.
            objSheet = objExcel.sheets(szSheet)

            'オートシェイプ削除
            DeleteAddShape(objSheet)

            '値の設定

            必要なシート数をコピー(szFNameSjis, objExcel, objSheet, iSheetNumOutput)


            'ブック内シート数分ループ
            iSheetNumCnt = 0
            ' One pass per output sheet. szSheet starts at the template and is advanced by
            ' getSheetName at the end of each pass.
            Do

                objSheet = objExcel.sheets(szSheet)


                With objSheet
                    ' Detail rows begin at row 12, so the 13 records of a sheet fill rows 12 to
                    ' 24.
                    r_occ = 12
                    '工事種別
                    .Range("A5:Z5").MergeCells = False
                    .Range("A5:Z5").Font.Underline = False
                    .Range("A5:E5").Borders(XlEdgeBottom).LineStyle = xlContinuous '罫線引く
                    .Range("A5").Value = "（建設工事の種類）"
                    .Range("E5").Value = "工事"
                    .Range("E5").HorizontalAlignment = xlRight
                    .Range("F5").Value = " （　税込　・　"
                    .Range("G5").Value = "税抜　）"

                    szAddr = "D5"
                    .Range(szAddr).HorizontalAlignment = xlCenter
                    szKojiShurui = getItemData(szFNameSjis, "KojiShurui")
                    .Range(szAddr).Value = szKojiShurui

                    '税抜き・税込み処理
                    szBuf = getItemData(szFNameSjis, "tax")
                    ' Only "nuki" or "komi" draws a circle over the matching tax label; any other
                    ' value leaves both unmarked.
                    Select Case szBuf
                        Case "nuki"
                            AddCricle税抜(objSheet)
                        Case "komi"
                            AddCricle税込(objSheet)
                    End Select


                    '工事の種類を丸で囲む
                    szBuf = getItemData(szFNameSjis, "dispUchi")
                    ' The kind circle is drawn only when dispUchi is exactly "true", and only for
                    ' the three listed kinds.
                    If StrComp(szBuf, "true") = 0 Then
                        Select Case szKojiShurui
                            Case "土木一式"
                                AddCriclePC(objSheet)
                            Case "とび・土工・ｺﾝｸﾘｰﾄ"
                                AddShape法面処理(objSheet)
                            Case "鋼構造物"
                                AddShape鋼橋上部(objSheet)
                        End Select
                    End If

                    ' Counters are reset on each sheet, so the row 26 and 27 figures cover that
                    ' sheet's rows only.
                    iGokeiJoho = 0
                    TotalKingaku = 0
                    TotalKingakuUci = 0
                    TotalKingakuMoto = 0
                    TotalKingakuMotoUci = 0

                    For i As Integer = 0 To 12
                        ' Global record index. For example, the second sheet (iSheetNumCnt 1) at i
                        ' 3 reads record 16.
                        iItemNo = i + iSheetNumCnt * 13

                        '建設工事の種類
                        szBuf = "r" & CStr(iItemNo) & "c4"
                        szBuf = getItemData(szFNameSjis, szBuf)
                        ' Only records flagged "-1" in c4 are written. Other rows stay blank but
                        ' still use up their sheet row.
                        If szBuf = "-1" Then
                            '工事名称
                            szBuf = "r" & CStr(iItemNo) & "c5"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If szBuf.Length > 0 Then
                                ' The "<br>" markers in the stored text become line breaks inside
                                ' the cell.
                                .Cells(r_occ, "A") = szBuf.Replace("<br>", vbCrLf)
                            End If

                            '請け負った立場
                            szBuf = "r" & CStr(iItemNo) & "c7"
                            ' Kept for the amount blocks below, where rows whose value is 元請 also
                            ' add to the Moto totals.
                            szTachiba = getItemData(szFNameSjis, szBuf)
                            If szTachiba.Length > 0 Then
                                .Cells(r_occ, "B") = szTachiba
                                .range("B" & CStr(r_occ)).HorizontalAlignment = xlCenter
                            End If

                            'シェア
                            szBuf = "r" & CStr(iItemNo) & "c9"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If StrComp(szBuf, "-1") = 0 Then
                                .Cells(r_occ, "C") = "JV"
                                .range("C" & CStr(r_occ)).HorizontalAlignment = xlCenter
                            End If

                            '施工場所
                            szBuf = "r" & CStr(iItemNo) & "c12"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If szBuf.Length > 0 Then
                                .Cells(r_occ, "D") = szBuf.Replace("<br>", vbCrLf)
                            End If

                            '発注者
                            szBuf = "r" & CStr(iItemNo) & "c14"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If szBuf.Length > 0 Then
                                .Cells(r_occ, "E") = szBuf.Replace("<br>", vbCrLf)
                                .range("E" & CStr(r_occ)).HorizontalAlignment = xlCenter
                            End If

                            '種別
                            szBuf = "r" & CStr(iItemNo) & "c16"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If szBuf.Length > 0 Then
                                .Cells(r_occ, "F") = szBuf.Replace("<br>", vbCrLf)
                                .range("F" & CStr(r_occ)).HorizontalAlignment = xlCenter
                            End If

                            '特定建設業
                            szBuf = "r" & CStr(iItemNo) & "c18"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If StrComp(szBuf, "-1") = 0 Then
                                .Cells(r_occ, "G") = "レ"
                                .range("G" & CStr(r_occ)).HorizontalAlignment = xlCenter
                            End If

                            '一般建設業
                            szBuf = "r" & CStr(iItemNo) & "c19"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            If StrComp(szBuf, "-1") = 0 Then
                                .Cells(r_occ, "H") = "レ"
                                .range("H" & CStr(r_occ)).HorizontalAlignment = xlCenter
                            End If

                            '請負金額 内
                            szBuf = "r" & CStr(iItemNo) & "c20"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            szBuf2 = "r" & CStr(iItemNo) & "c23"
                            szBuf2 = getItemData(szFNameSjis, szBuf2)
                            ' If both values are present, the cell shows "(c23)" above "c20千円" and
                            ' the totals add c23, not c20. For example, c20 "500" and c23 "550"
                            ' add 550. If only c20 is present, that value is shown and added. If
                            ' c20 is empty, nothing is shown or counted, even when c23 is present.
                            If szBuf.Length > 0 And szBuf2.Length > 0 Then
                                .Cells(r_occ, "I") = "(" & dispNum(szBuf2) & ")" & vbCrLf & dispNum(szBuf) & "千円"
                                iGokeiJoho = iGokeiJoho + 1
                                TotalKingaku = TotalKingaku + nz(szBuf2)
                                If StrComp(szTachiba, "元請") = 0 Then TotalKingakuMoto = TotalKingakuMoto + nz(szBuf2)
                            ElseIf szBuf.Length > 0 Then
                                .Cells(r_occ, "I") = dispNum(szBuf) & "千円"
                                iGokeiJoho = iGokeiJoho + 1
                                TotalKingaku = TotalKingaku + nz(szBuf)
                                If StrComp(szTachiba, "元請") = 0 Then TotalKingakuMoto = TotalKingakuMoto + nz(szBuf)
                            End If
                            '請負金額 元
                            szBuf = "r" & CStr(iItemNo) & "c26"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            szBuf2 = "r" & CStr(iItemNo) & "c29"
                            szBuf2 = getItemData(szFNameSjis, szBuf2)
                            If szBuf.Length > 0 And szBuf2.Length > 0 Then
                                .Cells(r_occ, "J") = "(" & dispNum(szBuf2) & ")" & vbCrLf & dispNum(szBuf) & "千円"
                                TotalKingakuUci = TotalKingakuUci + nz(szBuf2)
                                If StrComp(szTachiba, "元請") = 0 Then TotalKingakuMotoUci = TotalKingakuMotoUci + nz(szBuf2)
                            ElseIf szBuf.Length > 0 Then
                                .Cells(r_occ, "J") = dispNum(szBuf) & "千円"
                                TotalKingakuUci = TotalKingakuUci + nz(szBuf)
                                If StrComp(szTachiba, "元請") = 0 Then TotalKingakuMotoUci = TotalKingakuMotoUci + nz(szBuf)
                            End If

                            '工期
                            szBuf = "r" & CStr(iItemNo) & "c32"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            szBuf2 = "r" & CStr(iItemNo) & "c33"
                            szBuf2 = getItemData(szFNameSjis, szBuf2)
                            ' The two period columns K and L are written only when both the year
                            ' part and the month part are present.
                            If szBuf.Length > 0 And szBuf2.Length > 0 Then
                                .Cells(r_occ, "K") = szBuf & "年" & szBuf2 & "月"
                            End If

                            szBuf = "r" & CStr(iItemNo) & "c35"
                            szBuf = getItemData(szFNameSjis, szBuf)
                            szBuf2 = "r" & CStr(iItemNo) & "c36"
                            szBuf2 = getItemData(szFNameSjis, szBuf2)
                            If szBuf.Length > 0 And szBuf2.Length > 0 Then
                                .Cells(r_occ, "L") = szBuf & "年" & szBuf2 & "月"
                            End If
                        End If
                        ' Advances on every pass, including skipped records, so record i always
                        ' stays on row 12 + i.
                        r_occ = r_occ + 1
                    Next

                    '小計をセル
                    r_occ = 26
                    '完成工事高
                    .Cells(r_occ, "H") = dispNum(CStr(iGokeiJoho)) & " 件"
                    .Cells(r_occ, "I") = dispNum(CStr(TotalKingaku)) & "千円"
                    .Cells(r_occ, "J") = dispNum(CStr(TotalKingakuUci)) & "千円"
                    'ジェーヴィー施工高
                    .Cells(r_occ + 1, "K") = dispNum(CStr(TotalKingakuMoto)) & "千円"
                    .Cells(r_occ + 1, "L") = dispNum(CStr(TotalKingakuMotoUci)) & "千円"

                    iSheetNumCnt = iSheetNumCnt + 1
                    ' The loop exits before looking up another name, so objSheet is still the last
                    ' sheet filled when the loop ends.
                    If iSheetNumCnt >= iSheetNumOutput Then
                        Exit Do
                    End If

                    szSheet = getSheetName(iSheetNumCnt)

                End With
            Loop

            ' Grand totals go on the final sheet only. They come from precomputed keys in the data
            ' file and are not summed here.
            With objSheet
                '合計をセル
                r_occ = 30
                'GokeiKensu
                szBuf = getItemData(szFNameSjis, "GokeiKensu")
                .Cells(r_occ, "H") = dispNum(szBuf) & " 件"
                'GokeiKingaku
                szBuf = getItemData(szFNameSjis, "GokeiKingaku")
                .Cells(r_occ, "I") = dispNum(szBuf) & "千円"
                'GokeiKingakuUci
                szBuf = getItemData(szFNameSjis, "GokeiKingakuUci")
                If szBuf.Length > 0 Then
                    .Cells(r_occ, "J") = dispNum(szBuf) & "千円"
                End If

                szBuf = getItemData(szFNameSjis, "GokeiKingakuMoto")
                If szBuf.Length > 0 Then
                    .Cells(r_occ + 1, "K") = dispNum(szBuf) & "千円"
                End If
                szBuf = getItemData(szFNameSjis, "GokeiKingakuMotoUci")
                If szBuf.Length > 0 Then
                    .Cells(r_occ + 1, "L") = dispNum(szBuf) & "千円"
                End If
            End With

            '保存

            If bVisible Then
                ' Making Excel visible is also what stops the caller's Finally from quitting it.
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try


    End Sub


    ''' <summary>
    ''' Circles the 土木一式 label in J9.
    ''' </summary>
    Private Sub AddCriclePC(ByRef sheet)
        Dim szCellName As String
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer


        '「土木一式」という文言
        szCellName = "J9"
        ' The oval starts one sixth into the cell and spans 60% of its width. For example, a cell
        ' at Left 300 with Width 60 gives left 310 and width 36.
        iLeft = sheet.Range(szCellName).Left + sheet.Range(szCellName).Width / 6
        iTop = sheet.Range(szCellName).Top
        iWidth = sheet.Range(szCellName).Width * 0.6
        iHeight = sheet.Range(szCellName).Height

        drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)

    End Sub


    ''' <summary>
    ''' Same geometry as AddCriclePC, placed on J10.
    ''' </summary>
    Private Sub AddShape法面処理(ByRef sheet)
        Dim szCellName As String
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer


        szCellName = "J10"
        iLeft = sheet.Range(szCellName).Left + sheet.Range(szCellName).Width / 6
        iTop = sheet.Range(szCellName).Top
        iWidth = sheet.Range(szCellName).Width * 0.6
        iHeight = sheet.Range(szCellName).Height

        drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)

    End Sub


    ''' <summary>
    ''' Same geometry as AddCriclePC, placed on J11.
    ''' </summary>
    Private Sub AddShape鋼橋上部(ByRef sheet)
        Dim szCellName As String
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer


        szCellName = "J11"
        iLeft = sheet.Range(szCellName).Left + sheet.Range(szCellName).Width / 6
        iTop = sheet.Range(szCellName).Top
        iWidth = sheet.Range(szCellName).Width * 0.6
        iHeight = sheet.Range(szCellName).Height

        drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)


    End Sub






    Private Sub AddCricle税抜(ByRef sheet)

        Dim szCellName As String
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer


        szCellName = "G5"
        ' The oval starts slightly left of G5, by one twentieth of its width, and covers half the
        ' cell. For example, Left 400 with Width 80 gives left 396 and width 40.
        iLeft = sheet.Range(szCellName).Left - sheet.Range(szCellName).Width / 20
        iTop = sheet.Range(szCellName).Top
        iWidth = sheet.Range(szCellName).Width / 2
        iHeight = sheet.Range(szCellName).Height

        drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)

    End Sub


    Private Sub AddCricle税込(ByRef sheet)

        Dim szCellName As String
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer


        szCellName = "F5"
        ' The oval starts one fifth into F5 and covers half of it.
        iLeft = sheet.Range(szCellName).Left + sheet.Range(szCellName).Width / 5
        iTop = sheet.Range(szCellName).Top
        iWidth = sheet.Range(szCellName).Width / 2
        iHeight = sheet.Range(szCellName).Height

        drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)

    End Sub


    ''' <summary>
    ''' Every circle on the sheet passes through here. The coordinates are points, already rounded
    ''' to Integer by the callers.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim objShp

        ' With bgPrintImage off, no shape is added and the counter stays unchanged.
        If bgPrintImage = False Then Exit Sub

        With sheet
            ' A fill transparency of 1 keeps the cell text under the
            ' circle visible.
            objShp = .Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            With objShp
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Fill.Transparency = 1
                ' Shape names follow the shared counter. For example, a counter of 4 names the
                ' shape KCSHAPE5 and leaves the counter at 5.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End With


    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell, starting at szCol and moving iColStep columns each
    ''' time. Cells beyond the end of the string are blanked.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long, szData As String, szAddress As String


        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szData = Mid(szStr, i, 1)
                Else
                    szData = ""
                End If
                ' GetSzCol turns the starting column and an offset into a column name for this
                ' row.
                szAddress = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szAddress).Value = szData
            Next
            ' A nonzero iRow2 takes the next iColNum characters. For example, "ABCDE" with iColNum
            ' 3 puts A B C on iRow1 and D E "" on iRow2.
            If (iRow2) Then
                For i = 1 To iColNum
                    If Len(szStr) >= (i + iColNum) Then
                        szData = Mid(szStr, i + iColNum, 1)
                    Else
                        szData = ""
                    End If
                    szAddress = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szAddress).Value = szData
                Next
            End If


        End With

    End Sub

    ''' <summary>
    ''' Works out how many sheets the records need, clones the template that many times minus one,
    ''' and returns the count through iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, _
                                             ByRef objExcel As Object, _
                                             ByRef sheet As Object, _
                                             ByRef iNumSheet As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim iNumFieldGokei As Integer

        Dim szBuf As String
        Dim szSheetName As String


        'シートをコピー
        i = 0
        szBuf = ""
        szSheetName = ""
        ' Counts records by probing r0c1, r1c1 and so on. Counting stops at the first missing key.
        Do
            szBuf = "r" & CStr(i) & "c1"
            If existItemData(szFnameSjis, szBuf) = False Then
                Exit Do
            Else
                i = i + 1
            End If
        Loop
        iNumFieldGokei = i

        ' Rounds up to whole sheets of 13. For example, 27 records give 3 sheets, 26 give 2, and 0
        ' give 0.
        j = IIf(iNumFieldGokei Mod 13 = 0, iNumFieldGokei \ 13, iNumFieldGokei \ 13 + 1)
        For i = 2 To j
            ' Each copy is placed after the previous one, so the sheets end up in record order.
            sheet.Copy(after:=sheet) 'コピー実行
            ' Relies on the i-th sheet being named by getSheetName(i - 1). Index 1, for example,
            ' gives "様式第2号 (2)".
            szSheetName = getSheetName(i - 1) 'コピーしたシートのシート名を取得


            ' Pauses 100 ms before the copy is looked up by name.
            Threading.Thread.Sleep(100) '待ち時間

            szSheetName = getSheetName(i - 1) 'コピーしたシートのシート名を取得
            'コピーしたシートを次のコピー元にする
            sheet = objExcel.sheets(szSheetName)


        Next

        ' With zero records this is 0, and the caller's Do loop still fills the template once
        ' before its count check stops it.
        iNumSheet = j

    End Sub

    ''' <summary>
    ''' Index 0 is the template itself; index n gives the copy name with suffix n + 1, for example 2
    ''' gives "様式第2号 (3)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            '一件目はテンプレ名
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = "様式第2号 (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function

End Module
