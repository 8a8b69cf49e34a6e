''' <summary>
''' Fills an Excel construction-history form from key/value data held in a temporary text file. The
''' main routine copies the template workbook to the destination path and opens the copy in a
''' late-bound Excel instance. It then passes that instance to the fill routine. The fill routine
''' counts the works in the data and copies the form sheet so that each sheet holds thirteen works.
''' It then writes each sheet's rows and per-sheet totals, and the overall totals on the last sheet,
''' drawing oval marks beside chosen labels with names taken from a shared global counter.
''' </summary>
Module ModKojikeirekiEhime
    Const xlCenter = -4108
    Const xlRight = -4152
    Const xlLeft = -4131
    ''' <summary>
    ''' Name of the form sheet in the template; getSheetName returns it for index 0, and the names
    ''' of the copies are built from the same text.
    ''' </summary>
    Const szgSheetNameOrg = "様式第二号"
    '工事経歴書出力メイン
    Public Sub 工事経歴書愛媛県ExOutMain()
        ' Each run writes a fresh copy of the template. An existing file is deleted only after the
        ' user confirms, and a failed delete, as when the file is held open, stops the run.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        If System.IO.File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then Exit Sub
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try
            Dim objExcel
            ' Excel is reached through an untyped Object, so every Excel member call is resolved
            ' at run time.
            objExcel = CreateObject("Excel.Application")

            objExcel.workbooks.open(szgDstFullPath)

            工事経歴書ExOut(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    ''' <summary>工事経歴書の出力</summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' Every value comes from tempSjis.txt in the temporary folder, read by key through
        ' getItemData. If that file is absent, Excel is closed and nothing is written.
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)
        szTmpFolder &= "tempSjis.txt"

        If System.IO.File.Exists(szTmpFolder) = False Then
            MsgBox("ファイルがありません（" & szTmpFolder & "）", MsgBoxStyle.Information, "エクセル出力")
            ' Alerts are turned off before Quit so Excel closes the opened copy without asking to
            ' save it.
            objExcel.DisplayAlerts = False
            objExcel.Quit()
            Exit Sub
        End If

        Dim szSheetName As String = szgSheetNameOrg
        Dim objSheet = Nothing
        Dim szItemData As String = "", szItemDataMoto As String = ""
        ' iCountSheet is the zero-based index of the sheet being filled and also selects which
        ' block of thirteen works it shows. iSheetMax is set by the copy routine.
        Dim iRowStart As Integer = 0, iSheetMax As Integer = 0, iRowMoto As Integer, iItemNo As Integer, iCountSheet As Integer = 0
        Dim dbNyukinKei As Decimal = 0
        Dim dbSeikyuKei As Decimal = 0
        Dim dbNyukinKeiMoto As Decimal = 0
        Dim dbSeikyuKeiMoto As Decimal = 0
        Dim szShokumu As String = "", szUchiwake As String = "", iKensuKei As Integer = 0
        Try
            'シート数分処理を繰り返す
            objSheet = objExcel.sheets(szSheetName)
            '認印等を削除
            DeleteAddShape(objSheet)

            '必要なシート数だけコピー
            必要なシート数をコピー(szTmpFolder, objExcel, objSheet, iSheetMax)
            ' Shapes were removed from the template before copying, so every copy starts without
            ' them. The loop body runs at least once, so the first sheet is filled even when the
            ' data holds no works and iSheetMax is 0.
            Do
                'シートを選択
                objSheet = objExcel.sheets(szSheetName)
                With objSheet
                    ' Rows 11 to 23 of each sheet hold its thirteen works, one fixed row per work.
                    iRowStart = 11 '表の開始行
                    szShokumu = getItemData(szTmpFolder, "KojiShurui") '工種、売上区分の中の工事種類
                    ' The work type goes to C5, and the same value later chooses which breakdown
                    ' mark to draw.
                    If szShokumu.Length > 0 Then .Cells(5, "C") = szShokumu

                    szItemData = getItemData(szTmpFolder, "tax")
                    ' "nuki" circles the label at F5 and "komi" the one at E5; any other value
                    ' draws no tax mark.
                    Select Case szItemData
                        Case "nuki"
                            AddCricle税抜(objSheet)
                        Case "komi"
                            AddCricle税込(objSheet)
                    End Select
                    szItemData = getItemData(szTmpFolder, "dispUchi")
                    ' Breakdown marks are drawn only when dispUchi equals "true"; then the work
                    ' type picks one of three marks, and any other type gets none.
                    If StrComp(szItemData, "true") = 0 Then
                        '内訳を表示なら
                        Select Case szShokumu
                            Case "土木一式"
                                AddCriclePC(objSheet)
                            Case "とび・土工・ｺﾝｸﾘｰﾄ"
                                AddShape法面処理(objSheet)
                            Case "鋼構造物"
                                AddShape鋼橋上部(objSheet)
                        End Select
                    End If

                    '工事経歴
                    iKensuKei = 0 '工事の数
                    ' Sums restart for every sheet, so row 26 of each sheet covers only its own
                    ' thirteen rows.
                    dbNyukinKei = 0 '入金合計
                    dbSeikyuKei = 0 '請求合計
                    dbNyukinKeiMoto = 0 '入金合計
                    dbSeikyuKeiMoto = 0 '請求合計

                    For iRowMoto = 0 To 12
                        ' Global work number for this row: on the second sheet (iCountSheet 1),
                        ' row index 4 gives 4 + 13 = 17, so its keys begin "r17c".
                        iItemNo = iRowMoto + (iCountSheet * 13)
                        szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c4")
                        ' A work is written only when its c4 flag is "-1". Otherwise the row stays
                        ' blank, but iRowStart still advances, so each work keeps its fixed row.
                        If szItemData = "-1" Then
                            '工事名称
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c5")
                            If szItemData.Length > 0 Then
                                ' "<br>" markers in the data become line breaks inside the cell.
                                .Cells(iRowStart, "A") = szItemData.Replace("<br>", vbCrLf)
                            End If
                            '注文者の名称
                            szItemData = "r" & iItemNo & "c7"
                            ' szUchiwake keeps this row's column B value; the amount sums below
                            ' compare it with "元請" to build the N and P subtotals.
                            szUchiwake = getItemData(szTmpFolder, szItemData)
                            If szUchiwake.Length > 0 Then
                                .Cells(iRowStart, "B") = szUchiwake
                                .range("B" & iRowStart).HorizontalAlignment = xlCenter
                            End If

                            '自社が建設共同事業体（ＪＶ）の構成員取引先の構成員の場合
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c9")
                            ' c9, c18 and c19 use the same "-1" flag convention, printing "JV" in
                            ' column C or a tick in column G or H.
                            If StrComp(szItemData, "-1") = 0 Then
                                .Cells(iRowStart, "C") = "JV"
                                .range("C" & iRowStart).HorizontalAlignment = xlCenter
                            End If
                            '当社とのかかわり　主な工事内容
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c12")
                            If szItemData.Length > 0 Then
                                .Cells(iRowStart, "D") = szItemData.Replace("<br>", vbCrLf)
                            End If

                            '発注機関
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c14")
                            If szItemData.Length > 0 Then
                                .Cells(iRowStart, "E") = szItemData.Replace("<br>", vbCrLf)
                                .range("E" & iRowStart).HorizontalAlignment = xlCenter
                            End If
                            '施工場所
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c16")
                            If szItemData.Length > 0 Then
                                .Cells(iRowStart, "F") = szItemData.Replace("<br>", vbCrLf)
                                .range("F" & iRowStart).HorizontalAlignment = xlCenter
                            End If


                            'データ取得
                            '発注者との関係
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c18")
                            If StrComp(szItemData, "-1") = 0 Then
                                .Cells(iRowStart, "G") = "レ"
                                .range("G" & iRowStart).HorizontalAlignment = xlCenter
                            End If
                            '元請,下請
                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c19")
                            '元請
                            If StrComp(szItemData, "-1") = 0 Then
                                .Cells(iRowStart, "H") = "レ"
                                .range("H" & iRowStart).HorizontalAlignment = xlCenter
                            End If

                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c20") '請負代金の額(全額)
                            szItemDataMoto = getItemData(szTmpFolder, "r" & iItemNo & "c23") '請負代金の額(自社)
                            ' When both the full amount (c20) and the own-share amount (c23)
                            ' exist, the cell shows the own share in parentheses above the full
                            ' amount. The own share is what gets summed: c20 "5000" with c23
                            ' "3000" adds 3000. Only works with an amount here count toward
                            ' iKensuKei.
                            If szItemData.Length > 0 And szItemDataMoto.Length > 0 Then
                                .Cells(iRowStart, "J") = "(" & dispNum(szItemDataMoto) & ")" & vbCrLf & dispNum(szItemData)
                                iKensuKei = iKensuKei + 1
                                dbNyukinKei = dbNyukinKei + nz(szItemDataMoto)
                                If StrComp(szUchiwake, "元請") = 0 Then
                                    dbNyukinKeiMoto = dbNyukinKeiMoto + nz(szItemDataMoto)
                                End If
                            ElseIf szItemData.Length > 0 Then
                                .Cells(iRowStart, "J") = dispNum(szItemData)
                                iKensuKei = iKensuKei + 1
                                dbNyukinKei = dbNyukinKei + nz(szItemData)
                                If StrComp(szUchiwake, "元請") = 0 Then
                                    dbNyukinKeiMoto = dbNyukinKeiMoto + nz(szItemData)
                                End If
                            End If

                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c26") '請負代金の額(全額)
                            szItemDataMoto = getItemData(szTmpFolder, "r" & iItemNo & "c29") '請負代金の額(自社)
                            ' Same display and summing rule for the c26/c29 pair into dbSeikyuKei,
                            ' without changing the work count.
                            If szItemData.Length > 0 And szItemDataMoto.Length > 0 Then
                                .Cells(iRowStart, "L") = "(" & dispNum(szItemDataMoto) & ")" & vbCrLf & dispNum(szItemData)
                                dbSeikyuKei = dbSeikyuKei + nz(szItemDataMoto)
                                If StrComp(szUchiwake, "元請") = 0 Then
                                    dbSeikyuKeiMoto = dbSeikyuKeiMoto + nz(szItemDataMoto)
                                End If
                            ElseIf szItemData.Length > 0 Then
                                .Cells(iRowStart, "L") = dispNum(szItemData)
                                dbSeikyuKei = dbSeikyuKei + nz(szItemData)
                                If StrComp(szUchiwake, "元請") = 0 Then
                                    dbSeikyuKeiMoto = dbSeikyuKeiMoto + nz(szItemData)
                                End If
                            End If

                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c32") '年
                            szItemDataMoto = getItemData(szTmpFolder, "r" & iItemNo & "c33") '月
                            ' Year and month become "年…月" text only when both parts are present:
                            ' "3" and "4" give "3年4月". Either part alone leaves the cell empty.
                            If szItemData.Length > 0 And szItemDataMoto.Length > 0 Then
                                .Cells(iRowStart, "N") = szItemData & "年" & szItemDataMoto & "月"
                            End If

                            szItemData = getItemData(szTmpFolder, "r" & iItemNo & "c35") '年
                            szItemDataMoto = getItemData(szTmpFolder, "r" & iItemNo & "c36") '月
                            If szItemData.Length > 0 And szItemDataMoto.Length > 0 Then
                                .Cells(iRowStart, "P") = szItemData & "年" & szItemDataMoto & "月"
                            End If

                        End If
                        iRowStart = iRowStart + 1
                    Next

                    '合計
                    iRowStart = 26
                    ' Row 26 holds this sheet's totals: the work count in H, the two amount sums
                    ' in J and L, and their 元請 parts in N and P.
                    .Cells(iRowStart, "H") = dispNum(iKensuKei)
                    .Cells(iRowStart, "J") = dispNum(dbNyukinKei)
                    .Cells(iRowStart, "L") = dispNum(dbSeikyuKei)
                    .Cells(iRowStart, "N") = dispNum(dbNyukinKeiMoto)
                    .Cells(iRowStart, "P") = dispNum(dbSeikyuKeiMoto)


                    iCountSheet = iCountSheet + 1

                    ' After the last copied sheet the loop ends. Otherwise the next copy's name is
                    ' computed, and that sheet is selected at the top of the loop.
                    If iCountSheet >= iSheetMax Then Exit Do
                    szSheetName = getSheetName(iCountSheet)
                End With
            Loop

            ' After the loop, objSheet is the last filled sheet, so row 29 is written only there.
            ' Its figures come ready-made from the data file rather than from the per-sheet sums.
            With objSheet
                szItemData = getItemData(szTmpFolder, "GokeiKensu") 'GOKEI件数表示位置
                ' The count and total amount are always written, even when empty; the three values
                ' after them are written only when present.
                .Cells(29, "H") = dispNum(szItemData)
                '総計
                szItemData = getItemData(szTmpFolder, "GokeiKingaku")   'GOKEI金額表示位置
                .Cells(29, "J") = dispNum(szItemData)

                '下段記載金額内数
                szItemData = getItemData(szTmpFolder, "GokeiKingakuUci")    'GOKEI金額内　表示位置
                If szItemData.Length > 0 Then
                    .Cells(29, "L") = dispNum(szItemData)
                End If
                szItemData = getItemData(szTmpFolder, "GokeiKingakuMoto")   'GOKEI金額(元請)表示位置
                If szItemData.Length > 0 Then
                    .Cells(29, "N") = dispNum(szItemData)
                End If
                '総計内数（元請）
                szItemData = getItemData(szTmpFolder, "GokeiKingakuMotoUci")    'GOKEI金額内　表示位置
                If szItemData.Length > 0 Then
                    .Cells(29, "P") = dispNum(szItemData)
                End If

            End With

            ' The last sheet is activated before Excel is shown; with bVisible False the instance
            ' stays hidden.
            If bVisible Then
                objSheet.activate()

                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Any failure while filling closes the whole Excel instance without save prompts, so
            ' unsaved edits to the copy are lost.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            objExcel.DisplayAlerts = False
            objExcel.Quit()
        End Try
    End Sub
    Private Sub AddCriclePC(ByRef sheet)
        'PCHENの作成
        Dim szCell As String = "L9", x1 As Integer = 0, y1 As Integer = 0, iWidth As Integer = 0, iHeight As Integer = 0

        With sheet
            ' Oval over L9, indented a sixth of the cell width and raised a quarter of its height
            ' above the cell top, one cell in size. Integer variables round every position to
            ' whole points.
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6
            iWidth = .Range(szCell).Width
            y1 = .Range(szCell).Top - .Range(szCell).Height / 4
            iHeight = .Range(szCell).Height
        End With
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub
    Private Sub AddShape法面処理(ByRef sheet)
        'PCHENの作成
        Dim szCell As String = "L9", x1 As Integer = 0, y1 As Integer = 0, iWidth As Integer = 0, iHeight As Integer = 0

        With sheet
            ' Same oval over L9 as the PC mark, but set a quarter height below the top, half a
            ' cell height lower than that mark.
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6
            iWidth = .Range(szCell).Width
            y1 = .Range(szCell).Top + .Range(szCell).Height / 4
            iHeight = .Range(szCell).Height
        End With
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub
    Private Sub AddShape鋼橋上部(ByRef sheet)
        'PCHENの作成
        Dim szCell As String = "L10", x1 As Integer = 0, y1 As Integer = 0, iWidth As Integer = 0, iHeight As Integer = 0

        With sheet
            ' Oval on L10, aligned to its top with the same sixth-width indent.
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6
            iWidth = .Range(szCell).Width
            y1 = .Range(szCell).Top
            iHeight = .Range(szCell).Height
        End With
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    Private Sub AddCricle税抜(ByRef sheet)
        'PCHENの作成
        Dim szCell As String = "F5", x1 As Integer = 0, y1 As Integer = 0, iWidth As Integer = 0, iHeight As Integer = 0

        With sheet
            ' Half-width oval on F5, indented a sixth of the cell width.
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6
            iWidth = .Range(szCell).Width / 2
            y1 = .Range(szCell).Top
            iHeight = .Range(szCell).Height
        End With
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub
    Private Sub AddCricle税込(ByRef sheet)
        'PCHENの作成
        Dim szCell As String = "E5", x1 As Integer = 0, y1 As Integer = 0, iWidth As Integer = 0, iHeight As Integer = 0

        With sheet
            ' Half-width oval covering the right half of E5.
            x1 = .Range(szCell).Left + .Range(szCell).Width / 2
            iWidth = .Range(szCell).Width / 2
            y1 = .Range(szCell).Top
            iHeight = .Range(szCell).Height
        End With
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    Private Sub drawCircleExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, iWidth As Integer, iHeight As Integer)
        ' With bgPrintImage False, no mark is drawn and the counter stays unchanged.
        If bgPrintImage = False Then Exit Sub
        ' Full fill transparency leaves only the outline, so the
        ' printed text stays visible.
        With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            .Line.ForeColor.RGB = RGB(0, 0, 0)
            .Fill.Transparency = 1
            ' The name is KCSHAPE plus the next counter value (Trim drops the leading space Str
            ' gives positive numbers), so counter 4 gives KCSHAPE5. Advancing the counter
            ' afterwards keeps later names distinct.
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            .Line.Visible = True
        End With
        igKousinShpNum = igKousinShpNum + 1

    End Sub
    ''' <summary>
    ''' Writes szStr one character per cell: iColNum cells on row iRow1 from column szCol, spaced by
    ''' offsets (i-1)*iColStep through GetSzCol. Characters past the first iColNum continue on
    ''' iRow2, missing ones write empty cells, and anything beyond 2×iColNum is dropped. For
    ''' example, "12345" with iColNum 3 gives 1,2,3 on iRow1 and 4,5 and a blank on iRow2.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long, szChr As String, sz As String
        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szChr = Mid$(szStr, i, 1)
                Else
                    szChr = ""
                End If
                sz = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(sz).Value = szChr
            Next i
            ' Any nonzero iRow2 counts as True; passing 0 fills a single row.
            If iRow2 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szChr = Mid$(szStr, i + iColNum, 1)
                    Else
                        szChr = ""
                    End If
                    sz = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(sz).Value = szChr
                Next i
            End If
        End With
    End Sub
    '必要なシート数をコピー
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        ' Works are counted as the run of consecutive keys r0c1, r1c1, … present in the data, so
        ' the first missing index ends the count.
        Dim i As Integer = 0, j As Integer = 0, iNumSheet_ As Integer = 0
        Dim szItem As String = "", szSheetName As String = ""

        '必要なシート数をコピー
        i = 0
        Do While True
            szItem = "r" & i & "c1"
            If existItemData(szFnameSjis, szItem) = False Then Exit Do
            i = i + 1
        Loop
        '工事の件数を計算

        iNumSheet_ = CInt(i / 13)
        ' Sheets needed = works / 13, rounded up. CInt rounds to nearest, and this check adds one
        ' when that fell short: 14 works give CInt(1.08) = 1, then 2 sheets; 20 works give
        ' CInt(1.54) = 2 unchanged; no works give 0.
        If iNumSheet_ * 13 < i Then
            iNumSheet_ = iNumSheet_ + 1
        End If


        ' Each copy is placed after the current sheet and then becomes the current sheet, so
        ' copies follow in order. The loop expects the copy made at step j to carry the name
        ' getSheetName(j-1) returns, and makes no copy for fewer than two sheets.
        For j = 2 To iNumSheet_
            sheet.Copy(after:=sheet)

            szSheetName = getSheetName(j - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(j - 1)
            sheet = objExcel.sheets(szSheetName)
        Next

        ' Returned as iSheetMax, which bounds the fill loop.
        iNumSheet = iNumSheet_
    End Sub
    ''' <summary>
    ''' Index 0 is the template sheet. Index n names the copy "様式第二号 (n+1)", so 1 gives "様式第二号 (2)",
    ''' the suffix form Excel gives a copied sheet.
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = "様式第二号" & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function

End Module
