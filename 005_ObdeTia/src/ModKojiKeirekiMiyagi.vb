' Copies a template workbook to the destination path, opens it in Excel through late-bound COM and
' fills the "2号" sheet from key/value items read by getItemData out of a tempSjis.txt file in the
' temp folder. 工事経歴書宮城県ExOutMain prepares the file and starts Excel, then 工事経歴書ExOut removes old
' shapes, copies the sheet once for every 13 data rows, fills each copy, and writes grand totals
' on the last one. Oval outlines are drawn over header cells to mark choices. They are named with
' the shared counter igKousinShpNum, and only when bgPrintImage is set.
Option Strict Off
Option Explicit On

Module ModKojiKeirekiMiyagi
    ''' <summary>
    ''' Mirrors Excel's built-in constant values, because the workbook is reached through Object and
    ''' the interop enums are not available.
    ''' </summary>
    Private Const xlCenter = -4108
    Private Const xlRight = -4152
    Private Const xlLeft = -4131
    Private Const XlEdgeBottom = 9
    Private Const xlContinuous = 1
    ''' <summary>
    ''' Name of the template sheet; getSheetName builds the names of its copies from it.
    ''' </summary>
    Private Const szgSheetNameOrg = "2号"

    ''' <summary>
    ''' Refuses to run without the template, asks before replacing an existing output file, then
    ''' works on a fresh copy so the template itself is never edited.
    ''' </summary>
    Public Sub 工事経歴書宮城県ExOutMain()
        'エクセルファイルの存在チェック
        If Not IO.File.Exists(szgSrcFullPath) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        If IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                ' Deleting fails while the output workbook is open elsewhere, so the user is told
                ' to close it and the run stops before copying.
                IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If
        IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try
            Dim objExcel As Object
            ' Any failure in starting Excel, opening the copy or filling it ends in this single
            ' message.
            objExcel = CreateObject("Excel.Application")
            'エクセルファイルを開く
            objExcel.workbooks.open(szgDstFullPath)

            工事経歴書ExOut(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the opened workbook from the temp item file. Without that file it quits Excel with
    ''' alerts off, so no save prompt appears for the open workbook.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        'テンポラリフォルダの指定
        Dim szSjisTmp As String = GetTmpFolder()
        'テンポラリファイル名称（Sjis)
        AppendBackslash(szSjisTmp)
        szSjisTmp &= "tempSjis.txt"

        If Not IO.File.Exists(szSjisTmp) Then
            'ファイルがなければ、エラー終了
            MsgBox("ファイルがありません（" & szSjisTmp & "）", MsgBoxStyle.Information, "エクセル出力")
            objExcel.DisplayAlerts = False
            objExcel.Quit()
            Exit Sub
        End If
        Dim szSheetName = szgSheetNameOrg
        Dim objSheet As Object = Nothing
        Dim szStr As String = ""
        Dim szStr2 As String = ""
        Dim szCol As String = ""
        Dim iY_From As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim iSheetNo As Integer = 0
        Dim iRCidx As Integer = 0
        Dim szitname As String = ""
        Dim sz元請 As String = ""
        Dim iKensu As Integer = 0
        Dim dbKingaku As Decimal = 0
        Dim dbKingakuMoto As Decimal = 0
        Dim dbKingakuUci As Decimal = 0
        Dim dbKingakuMotoUci As Decimal = 0

        Try
            'エクセルシートの取得
            objSheet = objExcel.sheets(szSheetName)
            'エクセルシートの追加矩形があれば、すべて削除しておく。
            '(出力する経審の矩形の場合、シェイプを使って、
            'PICTURE_業者名 の名前で画像を使っているから、
            'この画像をすべて削除する必要があり)
            DeleteAddShape(objSheet)

            '必要な数だけシートをコピーする
            必要なシート数をコピー(szSjisTmp, objExcel, objSheet, iNumSheet)

            Do
                'エクセルシートの取得
                objSheet = objExcel.sheets(szSheetName)

                ' Data rows start at sheet row 12; thirteen items fill rows 12 to 24.
                iY_From = 12
                '2号のヘッダ出力開始
                With objSheet
                    ' Rebuilds the row 5 header: unmerges and un-underlines it, draws a bottom
                    ' border under A5:E5 and writes the label text around the work type placed in
                    ' D5.
                    .range("A5:Z5").MergeCells = False
                    .range("A5:Z5").Font.Underline = False
                    .range("A5:E5").Borders(XlEdgeBottom).LineStyle = xlContinuous
                    .range("A5").value = "（建設工事の種類）"
                    .range("E5").value = "工事"
                    .range("E5").HorizontalAlignment = xlRight
                    .range("F5").value = " （　税込　・　"
                    .range("G5").value = "税抜　）"

                    szCol = "D5"
                    .range(szCol).HorizontalAlignment = xlCenter
                    szitname = getItemData(szSjisTmp, "KojiShurui")
                    .range(szCol).value = szitname
                    szStr = getItemData(szSjisTmp, "tax")
                    ' "nuki" circles the 税抜 label in G5 and "komi" circles the 税込 label in F5; any
                    ' other value leaves both unmarked.
                    Select Case szStr
                        Case "nuki"
                            Call AddCricle税抜(objSheet)

                        Case "komi"
                            Call AddCricle税込(objSheet)
                    End Select

                    'うちを○でかこむ
                    szStr = getItemData(szSjisTmp, "dispUchi")
                    ' StrComp here is binary, so only the exact lowercase "true" turns on the うち
                    ' circle, and only for the three listed work types (J9, J10 or J11).
                    If StrComp(szStr, "true") = 0 Then
                        Select Case szitname
                            Case "土木一式"
                                Call AddCriclePC(objSheet)
                            Case "とび・土工・ｺﾝｸﾘｰﾄ"
                                Call AddShape法面処理(objSheet)
                            Case "鋼構造物"
                                Call AddShape鋼橋上部(objSheet)
                        End Select
                    End If
                End With
                '2号のヘッダ出力終了

                iKensu = 0
                dbKingaku = 0
                dbKingakuMoto = 0
                dbKingakuUci = 0
                dbKingakuMotoUci = 0
                '13行のデータをシートに出力します。
                For iX As Integer = 0 To 12
                    ' Items are numbered across sheets, so for example sheet index 1 and loop row
                    ' 3 read keys prefixed "r16".
                    iRCidx = iX + iSheetNo * 13
                    'a:主観、客観
                    szStr = "r" & iRCidx & "c4"
                    szStr = getItemData(szSjisTmp, szStr)
                    ' Only items whose c4 value is "-1" are written; other rows stay blank but
                    ' still advance the sheet row.
                    If szStr = "-1" Then
                        'データあり

                        'b:施工の対象とした発注者(工事1件ごとに記載) : 発令者
                        szStr = "r" & iRCidx & "c5"
                        szStr = getItemData(szSjisTmp, szStr)
                        If szStr.Length > 0 Then
                            ' "<br>" markers become CR/LF so the cell shows several lines.
                            objSheet.Cells(iY_From, "A") = szStr.Replace("<br>", vbCrLf)
                        End If

                        'h:元請・下請(工事1件ごとに記載)
                        szStr = "r" & iRCidx & "c7"
                        sz元請 = getItemData(szSjisTmp, szStr)
                        If szStr.Length > 0 Then
                            objSheet.Cells(iY_From, "B") = sz元請
                            objSheet.range("B" & iY_From).HorizontalAlignment = xlCenter
                        End If

                        ''I：国又は地方公共団体が注文者である工事
                        szStr = "r" & iRCidx & "c9"
                        szStr = getItemData(szSjisTmp, szStr)
                        ' A "-1" in c9 prints "JV" centred in column C.
                        If StrComp(szStr, "-1") = 0 Then
                            'JVを書く
                            objSheet.Cells(iY_From, "C") = "JV"
                            objSheet.range("C" & iY_From).HorizontalAlignment = xlCenter
                        End If

                        'c : 工事名
                        szStr = "r" & iRCidx & "c12"
                        szStr = getItemData(szSjisTmp, szStr)
                        If szStr.Length > 0 Then
                            objSheet.Cells(iY_From, "D") = szStr.Replace("<br>", vbCrLf)
                        End If

                        'g:工事現場の所在地
                        szStr = "r" & iRCidx & "c14"
                        szStr = getItemData(szSjisTmp, szStr)
                        If szStr.Length > 0 Then
                            objSheet.Cells(iY_From, "E") = szStr.Replace("<br>", vbCrLf)
                            objSheet.range("E" & iY_From).HorizontalAlignment = xlCenter
                        End If

                        szStr = "r" & iRCidx & "c16"
                        szStr = getItemData(szSjisTmp, szStr)
                        If szStr.Length > 0 Then
                            objSheet.Cells(iY_From, "F") = szStr.Replace("<br>", vbCrLf)
                            objSheet.range("F" & iY_From).HorizontalAlignment = xlCenter
                        End If

                        szStr = "r" & iRCidx & "c18"
                        szStr = getItemData(szSjisTmp, szStr)
                        If StrComp(szStr, "-1") = 0 Then
                            'レを書く
                            objSheet.Cells(iY_From, "G") = "レ"
                            objSheet.range("G" & iY_From).HorizontalAlignment = xlCenter
                        End If

                        szStr = "r" & iRCidx & "c19"
                        szStr = getItemData(szSjisTmp, szStr)
                        If StrComp(szStr, "-1") = 0 Then
                            'レを書く
                            objSheet.Cells(iY_From, "H") = "レ"
                            objSheet.range("H" & iY_From).HorizontalAlignment = xlCenter
                        End If

                        szStr = "r" & iRCidx & "c20"
                        szStr = getItemData(szSjisTmp, szStr)
                        szStr2 = "r" & iRCidx & "c23"
                        szStr2 = getItemData(szSjisTmp, szStr2)
                        ' When both c20 and c23 are filled, the cell shows c23 in parentheses
                        ' above c20, and the totals add c23. With only c20, that value is shown
                        ' and added. With c20 empty, nothing is written or counted, even if c23
                        ' has a value.
                        If szStr.Length > 0 And szStr2.Length > 0 Then
                            '注意!! 単位は千円
                            objSheet.Cells(iY_From, "I") = "(" & dispNum(szStr2) & ")" & vbCrLf & dispNum(szStr) & "千円"
                            ' The per-sheet count covers only rows with an amount, not every "-1"
                            ' row.
                            iKensu = iKensu + 1
                            dbKingaku = dbKingaku + nz(szStr2)
                            ' Amounts are added to the 元請 totals only when c7 is exactly "元請".
                            If StrComp(sz元請, "元請") = 0 Then
                                dbKingakuMoto = dbKingakuMoto + nz(szStr2)
                            End If
                        ElseIf szStr.Length > 0 Then
                            objSheet.Cells(iY_From, "I") = dispNum(szStr) & "千円"
                            iKensu = iKensu + 1
                            dbKingaku = dbKingaku + nz(szStr)
                            If StrComp(sz元請, "元請") = 0 Then
                                dbKingakuMoto = dbKingakuMoto + nz(szStr)
                            End If
                        End If

                        szStr = "r" & iRCidx & "c26"
                        szStr = getItemData(szSjisTmp, szStr)
                        szStr2 = "r" & iRCidx & "c29"
                        szStr2 = getItemData(szSjisTmp, szStr2)
                        ' Column J follows the same rule with c26 and c29, and feeds the うち totals
                        ' instead of the main ones; it does not change the count.
                        If szStr.Length > 0 And szStr2.Length > 0 Then
                            objSheet.Cells(iY_From, "J") = "(" & dispNum(szStr2) & ")" & vbCrLf & dispNum(szStr) & "千円"
                            dbKingakuUci = dbKingakuUci + nz(szStr2)
                            If StrComp(sz元請, "元請") = 0 Then
                                dbKingakuMotoUci = dbKingakuMotoUci + nz(szStr2)
                            End If
                        ElseIf szStr.Length > 0 Then
                            objSheet.Cells(iY_From, "J") = dispNum(szStr) & "千円"
                            dbKingakuUci = dbKingakuUci + nz(szStr)
                            If StrComp(sz元請, "元請") = 0 Then
                                dbKingakuMotoUci = dbKingakuMotoUci + nz(szStr)
                            End If
                        End If

                        szStr = "r" & iRCidx & "c32"
                        szStr = getItemData(szSjisTmp, szStr)
                        szStr2 = "r" & iRCidx & "c33"
                        szStr2 = getItemData(szSjisTmp, szStr2)
                        If szStr.Length > 0 And szStr2.Length > 0 Then
                            ' Year and month are joined as "年…月" only when both parts are present.
                            objSheet.Cells(iY_From, "K") = szStr & "年" & szStr2 & "月"
                        End If

                        'e:工事完成時点
                        szStr = "r" & iRCidx & "c35"
                        szStr = getItemData(szSjisTmp, szStr)
                        szStr2 = "r" & iRCidx & "c36"
                        szStr2 = getItemData(szSjisTmp, szStr2)
                        If szStr.Length > 0 And szStr2.Length > 0 Then
                            objSheet.Cells(iY_From, "L") = szStr & "年" & szStr2 & "月"
                        End If
                    End If
                    iY_From = iY_From + 1
                Next

                ' Per-sheet totals go to row 26 (count, amount, うち amount) and row 27 (元請 amount
                ' and 元請 うち amount).
                iY_From = 26
                objSheet.Cells(iY_From, "H") = dispNum(iKensu) & " 件"
                objSheet.Cells(iY_From, "I") = dispNum(dbKingaku) & "千円"
                objSheet.Cells(iY_From, "J") = dispNum(dbKingakuUci) & "千円"
                objSheet.Cells(iY_From + 1, "K") = dispNum(dbKingakuMoto) & "千円"
                objSheet.Cells(iY_From + 1, "L") = dispNum(dbKingakuMotoUci) & "千円"

                iSheetNo = iSheetNo + 1
                ' Leaving here keeps objSheet on the last filled sheet, which is where the grand
                ' totals below are written.
                If iSheetNo >= iNumSheet Then
                    Exit Do
                End If
                szSheetName = getSheetName(iSheetNo)
            Loop

            '直接完成工事ないの総計出力
            iY_From = 30
            'a:当該審査基準日時点における審査対象となる
            szStr = getItemData(szSjisTmp, "GokeiKensu")
            ' Count and amount are always written, even when empty; the other three totals are
            ' written only when present.
            objSheet.Cells(iY_From, "H") = dispNum(szStr) & " 件"
            szStr = getItemData(szSjisTmp, "GokeiKingaku")
            objSheet.Cells(iY_From, "I") = dispNum(szStr) & "千円"
            szStr = getItemData(szSjisTmp, "GokeiKingakuUci")
            If szStr.Length > 0 Then
                objSheet.Cells(iY_From, "J") = dispNum(szStr) & "千円"
            End If
            szStr = getItemData(szSjisTmp, "GokeiKingakuMoto")
            If szStr.Length > 0 Then
                objSheet.Cells(iY_From + 1, "K") = dispNum(szStr) & "千円"
            End If
            szStr = getItemData(szSjisTmp, "GokeiKingakuMotoUci")
            If szStr.Length > 0 Then
                objSheet.Cells(iY_From + 1, "L") = dispNum(szStr) & "千円"
            End If

            ' The workbook is shown only after filling finishes, with the last sheet active.
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            objExcel.DisplayAlerts = False
            objExcel.Quit()
        End Try
    End Sub

    '2号、様式第八号
    Private Sub AddCriclePC(ByRef sheet As Object)
        Dim szCol As String = "J9"
        Dim iLeft = 0
        Dim iTop As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            ' Oval starts a sixth of the cell width in and spans 60% of it; for a cell at left 400
            ' and width 60 that is left 410, width 36.
            iLeft = .Range(szCol).Left + .Range(szCol).Width / 6
            iWidth = .Range(szCol).Width * 0.6
            iTop = .Range(szCol).Top
            iHeight = .Range(szCol).Height
        End With

        Call drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)
    End Sub

    '2号、様式第八号 法面処理
    Private Sub AddShape法面処理(ByRef sheet As Object)
        Dim szCol As String = "J10"
        Dim iLeft = 0
        Dim iTop As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            iLeft = .Range(szCol).Left + .Range(szCol).Width / 6
            iWidth = .Range(szCol).Width * 0.6
            iTop = .Range(szCol).Top
            iHeight = .Range(szCol).Height
        End With

        Call drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)
    End Sub

    '2号、様式第十八号 鋼橋上部工事
    Private Sub AddShape鋼橋上部(ByRef sheet As Object)
        Dim szCol As String = "J11"
        Dim iLeft = 0
        Dim iTop As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            iLeft = .Range(szCol).Left + .Range(szCol).Width / 6
            iWidth = .Range(szCol).Width * 0.6
            iTop = .Range(szCol).Top
            iHeight = .Range(szCol).Height
        End With

        Call drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)
    End Sub

    '2号、税抜を○でかこむ
    Private Sub AddCricle税抜(ByRef sheet As Object)
        Dim szCol As String = "G5"
        Dim iLeft = 0
        Dim iTop As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            ' Starts slightly left of G5 (a twentieth of its width) and covers half the cell; for
            ' left 300 and width 60 that is left 297, width 30.
            iLeft = .Range(szCol).Left - .Range(szCol).Width / 20
            iWidth = .Range(szCol).Width / 2
            iTop = .Range(szCol).Top
            iHeight = .Range(szCol).Height
        End With

        Call drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)
    End Sub
    '2号、税込を○でかこむ
    Private Sub AddCricle税込(ByRef sheet As Object)
        Dim szCol As String = "F5"
        Dim iLeft = 0
        Dim iTop As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            ' Starts a fifth of F5's width in and covers half the cell, so it lands on the 税込
            ' text.
            iLeft = .Range(szCol).Left + .Range(szCol).Width / 5
            iWidth = .Range(szCol).Width / 2
            iTop = .Range(szCol).Top
            iHeight = .Range(szCol).Height
        End With

        Call drawCircleExe(sheet, iLeft, iTop, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Does nothing unless bgPrintImage is set.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim objShp As Object = Nothing
        If bgPrintImage Then
            With sheet.Shapes
                objShp = .AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            End With
            With objShp
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Full transparency leaves only the black outline, so the cell text under the oval
                ' stays readable.
                .Fill.Transparency = 1 'とうめいに設定
                ' The shared counter is raised after each oval, so the names stay distinct across
                ' calls: KCSHAPE1, KCSHAPE2 and so on.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                '2011/11/01線をみえるように。
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If

    End Sub


    ''' <summary>
    ''' Writes szStr one character per cell along row iRow1, beginning at szCol and stepping
    ''' iColStep columns through GetSzCol. Cells past the end of the string are cleared. A nonzero
    ''' iRow2 takes the next iColNum characters on that row. For "12345" with iColNum 3, row 1 gets
    ''' 1,2,3 and row 2 gets 4,5 and an empty cell.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, _
                            ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long
        Dim szStr2 As String
        Dim szStr3 As String
        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szStr2 = Mid(szStr, i, 1)
                Else
                    szStr2 = ""
                End If
                szStr3 = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szStr3).value = szStr2
            Next
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szStr2 = Mid(szStr, i + iColNum, 1)
                    Else
                        szStr2 = ""
                    End If
                    szStr3 = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szStr3).value = szStr2
                Next
            End If
        End With
    End Sub

    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, _
                                        ByRef iNumSheet As Integer)
        Dim iX As Integer = 0
        Dim iY As Integer = 0
        Dim iSheetCnt As Integer = 0
        Dim szStr As String = ""
        Dim szSheetName As String = ""

        iX = 0
        ' Counts items by probing r0c1, r1c1 and so on until the first missing key; a gap ends the
        ' count early.
        Do While True
            szStr = "r" & iX & "c1"
            If existItemData(szFnameSjis, szStr) = False Then Exit Do
            iX = iX + 1
        Loop
        ' Rounds up to whole sheets of 13. 14 items gives CInt(1.08)=1, then 13<14 makes it 2; 20
        ' gives CInt(1.54)=2, which is kept; 0 items gives 0, and the fill loop still runs once.
        iSheetCnt = CInt(iX / 13)
        If iSheetCnt * 13 < iX Then iSheetCnt = iSheetCnt + 1
        iNumSheet = iSheetCnt

        For iY = 2 To iNumSheet
            ' Each copy is placed after the current sheet, and the variable then moves to it. The
            ' name lookup expects Excel to call the copies "2号 (2)", "2号 (3)" and so on, as
            ' getSheetName produces.
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(iY - 1)
            Threading.Thread.Sleep(100)
            szSheetName = getSheetName(iY - 1)
            sheet = objExcel.sheets(szSheetName)
        Next
    End Sub

    ''' <summary>
    ''' Sheet index 0 is the template name itself; index n is the name plus " (n+1)", so 1 gives "2号
    ''' (2)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim s As String = ""
        If iSheetNo = 0 Then
            s = szgSheetNameOrg
        Else
            s = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
        getSheetName = s
    End Function

End Module
