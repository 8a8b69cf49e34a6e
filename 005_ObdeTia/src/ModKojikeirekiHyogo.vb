''' <summary>
''' Fills a copy of a Hyogo-format construction work history workbook from keyed values in a temp
''' text file. It drives Excel by late binding. The main routine copies the source workbook to the
''' destination path, opens it and calls the fill routine. The fill routine first makes one copy of
''' the template sheet for every 13 item rows. It then walks the sheets by the names getSheetName
''' produces, writing the header, 13 data rows starting at row 12 and page subtotals at rows 26–27.
''' Grand totals from the file go to rows 30–31 of the last sheet. Circle marks are oval shapes
''' drawn only while bgPrintImage is set, numbered through the shared counter igKousinShpNum.
''' </summary>
Module ModKojikeirekiHyogo

    '兵庫県指定の様式
    '補助的に（国交省OKPと同一）

    'Excel定数

    'Horizontal Alignment
    '水平位置 
    Private Const xlCenter = -4108 '中央揃え
    ''' <summary>
    ''' Numeric values of Excel constants are declared here because the Excel object is created with
    ''' CreateObject and used as Object, so Excel's named enumerations are not available.
    ''' </summary>
    Private Const xlRight = -4152  '右詰め
    Private Const xlLeft = -4131   '左詰め

    'Border position
    Private Const XlEdgeBottom As Integer = 9
    'Line Style 罫線種類
    Private Const xlContinuous As Integer = 1

    ''' <summary>
    ''' Name of the template sheet; getSheetName derives the names of its copies from it, so the
    ''' sheet loop depends on this matching the workbook.
    ''' </summary>
    Private Const szgSheetNameOrg As String = "第二号"


    ''' <summary>
    ''' Entry point; the source and destination paths are module-level values set elsewhere, and the
    ''' destination is always rebuilt from a fresh copy of the source.
    ''' </summary>
    Sub 工事経歴書兵庫県ExOutMain()

        '工事経歴書　兵庫県版
        'エクセル　ファイルをコピーして


        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub

        End If

        ' The old file is deleted first because File.Copy without the overwrite flag throws when
        ' the destination exists.
        If System.IO.File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then Exit Sub
            Try
                Call System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        Call System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Dim objExcel As Object = Nothing
        Try
            objExcel = CreateObject("Excel.Application")
            'ブックを開く
            objExcel.workbooks.open(szgDstFullPath)

            '工事経歴書　出力
            Call 工事経歴書ExOut(objExcel, True)

            ' The call passes True, so Excel only becomes visible when the fill reaches its end;
            ' errors inside 工事経歴書ExOut are caught there, visible stays False and the instance is
            ' quit here instead of being left hidden.
            If objExcel.visible = False Then
                Call QuitExcel(objExcel)
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' objExcel is still Nothing when CreateObject itself failed, so there is nothing to
            ' quit.
            If objExcel IsNot Nothing Then
                Call QuitExcel(objExcel)
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Fills every output sheet; bVisible decides whether the last sheet is shown to the user, and
    ''' any exception stops the fill with a message, leaving sheets already written as they are.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, bVisible As Boolean)

        'ファイルパスをまとめる
        Dim szFnameSjis As String
        ' All values come from getItemData/existItemData reading keys from tempSjis.txt in the
        ' temp folder; without that file nothing is written.
        szFnameSjis = GetTmpFolder()    'Temp フォルダーを得る
        AppendBackslash(szFnameSjis)    'フォルダー名にバックスラッシュを追加する
        szFnameSjis += "tempSjis.txt"   'ファイル名を追記

        'テンプレートファイルがあるなら
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        ' Starts at the template sheet and is advanced with getSheetName(iSheetCnt) after each
        ' page.
        Dim szSheetName As String = szgSheetNameOrg
        Dim objSheet
        Dim iItemCount As Integer '項目名（日付、市町村名、・・・等）の数
        Dim iNumSheet As Integer 'ブック内のシ－ト数

        Dim szItem As String = ""
        Dim szData As String = ""

        Dim iRow As Integer = 0
        Dim iSheetCnt As Integer = 0
        Dim iArray As Integer = 0

        Dim szTehai As String = ""
        Dim iInNumGyosha As Integer = 0
        Dim dcUkeoiKingaku As Decimal = 0
        Dim dcItakuKingaku As Decimal = 0
        Dim dcMotoUkeoiKingaku As Decimal = 0
        Dim dcMotoItakuKingaku As Decimal = 0

        Try
            ' Cleanup runs on the template before copying, so every copy starts from the same
            ' state.
            objSheet = objExcel.sheets(szSheetName)

            '罫線削除
            Call DeleteAddShape(objSheet)

            '必要なシート数をコピー
            必要なシート数をコピー(szFnameSjis, objExcel, objSheet, iNumSheet)

            '全てのシートで繰り返し
            Do

                ' Looked up by name again because 必要なシート数をコピー reassigns objSheet (ByRef) to its
                ' last copy.
                objSheet = objExcel.sheets(szSheetName)

                With objSheet

                    ' Data rows run from 12 to 24, one per iArray value.
                    iRow = 12

                    '4行目 建設工事の種類
                    .Range("A5:L5").MergeCells = False

                    ' Row 5 is unmerged and reformatted so the work type, "工事" and the tax choice
                    ' sit in separate cells, with a rule under A5:E5.
                    .Range("A5:L5").Font.Underline = False
                    .Range("A5:E5").Borders(XlEdgeBottom).LineStyle = xlContinuous

                    .Range("A5").Value = "（建設工事の種類）"
                    .Range("E5").Value = "工事"
                    .Range("E5").HorizontalAlignment = xlRight
                    .Range("F5").Value = " （　税込　・　"
                    .Range("G5").Value = "税抜　）"
                    Dim szAddrKojiShurui As String = "D5"
                    .Range(szAddrKojiShurui).HorizontalAlignment = xlCenter


                    '工事の種類
                    Dim szKojiShurui As String = getItemData(szFnameSjis, "KojiShurui")
                    .Range(szAddrKojiShurui).Value = szKojiShurui

                    '税込・税抜
                    szData = getItemData(szFnameSjis, "tax")
                    ' "nuki" circles 税抜 in G5, "komi" circles 税込 in F5; any other value draws no
                    ' mark.
                    Select Case szData
                        Case "nuki"
                            Call AddCricle税抜(objSheet)

                        Case "komi"
                            Call AddCricle税込(objSheet)

                    End Select

                    '発注者名記入「内」のときと同一事業所を●で表示
                    szData = getItemData(szFnameSjis, "dispUchi")
                    ' Only the exact string "true" enables the mark; the work type then picks the
                    ' row: J9, J10 or J11, and other types get no mark.
                    If StrComp(szData, "true") = 0 Then

                        '建設工事の種類ごとに異なる場所に
                        Select Case szKojiShurui

                            Case "土木一式"                'PC        P6（3DS-TE）

                                Call AddCriclePC(objSheet)

                            Case "とび・土工・ｺﾝｸﾘｰﾄ"     '法面処理    AH（3DS-TE）

                                Call AddShape法面処理(objSheet)

                            Case "鋼構造物"                '鋼橋上部    X（3DS-TE）

                                Call AddShape鋼橋上部(objSheet)


                        End Select
                    End If

                    '工事経歴の欄
                    iInNumGyosha = 0
                    ' Reset per sheet, so the row 26–27 figures are page subtotals, not running
                    ' totals.
                    dcUkeoiKingaku = 0
                    dcItakuKingaku = 0
                    dcMotoUkeoiKingaku = 0
                    dcMotoItakuKingaku = 0

                    '13行（1ページ）でシオリ
                    For iArray = 0 To 12

                        ' Global item index: on the second sheet (iSheetCnt = 1) with iArray = 3
                        ' it is 16, so keys such as "r16c4" and "r16c5" are read.
                        iItemCount = iArray + (iSheetCnt * 13)

                        '行数データなら
                        szData = "r" & iItemCount & "c4"
                        szData = getItemData(szFnameSjis, szData)
                        ' Rows whose c4 flag is not "-1" stay blank, but iRow still advances, so
                        ' each item keeps its fixed line on the page.
                        If szData = "-1" Then

                            'No1~13
                            szData = "r" & iItemCount & "c5"
                            szData = getItemData(szFnameSjis, szData)
                            If (szData.Length > 0) Then
                                ' "<br>" in the data becomes a line break inside the cell.
                                .Cells(iRow, "A") = szData.Replace("<br>", vbCrLf)
                            End If

                            '発注者名　記入
                            szData = "r" & iItemCount & "c7"
                            ' Kept for the "元請" checks in the amount blocks below, which add to
                            ' the 元請 subtotals.
                            szTehai = getItemData(szFnameSjis, szData)
                            If (szTehai.Length > 0) Then
                                .Cells(iRow, "B") = szTehai
                                .range("B" & iRow).HorizontalAlignment = xlCenter
                            End If

                            '発注者名　専任
                            szData = "r" & iItemCount & "c9"
                            szData = getItemData(szFnameSjis, szData)
                            ' A "-1" flag writes "JV"; any other value leaves column C empty.
                            If StrComp(szData, "-1") = 0 Then
                                .Cells(iRow, "C") = "JV"
                                .range("C" & iRow).HorizontalAlignment = xlCenter
                            End If

                            '工事名
                            szData = "r" & iItemCount & "c12"
                            szData = getItemData(szFnameSjis, szData)
                            If (szData.Length > 0) Then
                                .Cells(iRow, "D") = szData.Replace("<br>", vbCrLf)
                            End If

                            '手持ち業務の状況　配置予定技術者
                            szData = "r" & iItemCount & "c14"
                            szData = getItemData(szFnameSjis, szData)
                            If (szData.Length > 0) Then
                                .Cells(iRow, "E") = szData.Replace("<br>", vbCrLf)
                                .range("E" & iRow).HorizontalAlignment = xlCenter
                            End If

                            '発注機関
                            szData = "r" & iItemCount & "c16"
                            szData = getItemData(szFnameSjis, szData)
                            If (szData.Length > 0) Then
                                .Cells(iRow, "F") = szData.Replace("<br>", vbCrLf)
                                .range("F" & iRow).HorizontalAlignment = xlCenter
                            End If

                            '対象工事の技術者区分  イ
                            szData = "r" & iItemCount & "c18"
                            szData = getItemData(szFnameSjis, szData)
                            If StrComp(szData, "-1") = 0 Then
                                .Cells(iRow, "G") = "レ"
                                .range("G" & iRow).HorizontalAlignment = xlCenter
                            End If

                            '対象工事の技術者区分  ロ
                            szData = "r" & iItemCount & "c19"
                            szData = getItemData(szFnameSjis, szData)
                            If StrComp(szData, "-1") = 0 Then
                                .Cells(iRow, "H") = "レ"
                                .range("H" & iRow).HorizontalAlignment = xlCenter
                            End If

                            '請負実績（金額及び消費税）
                            szData = "r" & iItemCount & "c20"
                            szItem = getItemData(szFnameSjis, szData)
                            szData = "r" & iItemCount & "c23"
                            szData = getItemData(szFnameSjis, szData)
                            ' With both c20 and c23 present, the cell shows "(c23)" over "c20千円",
                            ' and the totals add the c23 value; with only c20, that value is shown
                            ' and added. If c20 is empty, nothing is written or counted.
                            If szItem.Length > 0 And szData.Length > 0 Then
                                .Cells(iRow, "I") = "(" & dispNum(szData) & ")" & vbCrLf &
                                                dispNum(szItem) & "千円"

                                ' The job count rises only when an 請負 amount exists; the 受託 block
                                ' below never changes it.
                                iInNumGyosha += 1

                                '請負実績（金額及び消費税）
                                dcUkeoiKingaku += nz(szData)

                                '発注者名　元請
                                If StrComp(szTehai, "元請") = 0 Then
                                    dcMotoUkeoiKingaku += nz(szData)
                                End If

                            ElseIf szItem.Length > 0 Then
                                .Cells(iRow, "I") = dispNum(szItem) & "千円"

                                iInNumGyosha += 1

                                '請負実績（金額及び消費税）
                                dcUkeoiKingaku += nz(szItem)

                                '発注者名　元請
                                If StrComp(szTehai, "元請") = 0 Then
                                    dcMotoUkeoiKingaku += nz(szItem)
                                End If

                            End If

                            '受託実績（金額及び消費税）
                            szData = "r" & iItemCount & "c26"
                            szItem = getItemData(szFnameSjis, szData)
                            szData = "r" & iItemCount & "c29"
                            szData = getItemData(szFnameSjis, szData)
                            ' Same pattern as the 請負 block, using c26 and c29 for column J.
                            If szItem.Length > 0 And szData.Length > 0 Then
                                .Cells(iRow, "J") = "(" & dispNum(szData) & ")" & vbCrLf &
                                                                dispNum(szItem) & "千円"

                                '受託実績（金額及び消費税）
                                dcItakuKingaku += nz(szData)

                                '発注者名　元請
                                If StrComp(szTehai, "元請") = 0 Then
                                    dcMotoItakuKingaku += nz(szData)
                                End If

                            ElseIf szItem.Length > 0 Then
                                .Cells(iRow, "J") = dispNum(szItem) & "千円"

                                '受託実績（金額及び消費税）
                                dcItakuKingaku += nz(szItem)

                                '発注者名　元請
                                If StrComp(szTehai, "元請") = 0 Then
                                    dcMotoItakuKingaku += nz(szItem)
                                End If

                            End If

                            '着工年月
                            szData = "r" & iItemCount & "c32"
                            szItem = getItemData(szFnameSjis, szData)
                            szData = "r" & iItemCount & "c33"
                            szData = getItemData(szFnameSjis, szData)
                            If szItem.Length > 0 And szData.Length > 0 Then
                                ' Year and month must both be present; if either is empty the cell
                                ' is left blank.
                                .Cells(iRow, "K") = szItem & "年" & szData & "月"
                            End If

                            '完成年月
                            szData = "r" & iItemCount & "c35"
                            szItem = getItemData(szFnameSjis, szData)
                            szData = "r" & iItemCount & "c36"
                            szData = getItemData(szFnameSjis, szData)
                            If szItem.Length > 0 And szData.Length > 0 Then
                                .Cells(iRow, "L") = szItem & "年" & szData & "月"
                            End If

                        End If

                        ' Advances for every index, including skipped ones, so the 13 rows map to
                        ' indexes iSheetCnt*13 to iSheetCnt*13+12.
                        iRow += 1

                    Next

                    '工事経歴計
                    iRow = 26

                    '工事件数
                    .Cells(iRow, "H") = dispNum(iInNumGyosha) & " 件"

                    '請負実績（金額及び消費税）
                    .Cells(iRow, "I") = dispNum(dcUkeoiKingaku) & "千円"

                    '受託実績（金額及び消費税）
                    .Cells(iRow, "J") = dispNum(dcItakuKingaku) & "千円"

                    '請負に係る工事の実績額（元請）
                    .Cells((iRow + 1), "K") = dispNum(dcMotoUkeoiKingaku) & "千円"

                    '受託に係る工事の実績額（元請）
                    .Cells((iRow + 1), "L") = dispNum(dcMotoItakuKingaku) & "千円"

                End With

                'コピー回数
                iSheetCnt += 1

                '回数満了なら
                If iSheetCnt >= iNumSheet Then

                    ' The check comes after the first page is filled, so with no items (iNumSheet
                    ' = 0) the template is still filled once and then the loop exits.
                    Exit Do

                Else

                    '次のシート名へ
                    szSheetName = getSheetName(iSheetCnt)

                End If

            Loop

            ' Grand totals go only to objSheet, which is the last sheet filled; they are taken
            ' from file keys, not from the sums computed above.
            iRow = 30
            szData = getItemData(szFnameSjis, "GokeiKensu")
            objSheet.Cells(iRow, "H") = dispNum(szData) & " 件"

            szData = getItemData(szFnameSjis, "GokeiKingaku")
            objSheet.Cells(iRow, "I") = dispNum(szData) & "千円"

            szData = getItemData(szFnameSjis, "GokeiKingakuUci")
            ' Count and overall amount are always written; the 受託 and 元請 totals only when the file
            ' has a value.
            If szData.Length > 0 Then
                objSheet.Cells(iRow, "J") = dispNum(szData) & "千円"
            End If

            '請負に係る工事の実績額（元請）
            szData = getItemData(szFnameSjis, "GokeiKingakuMoto")
            If szData.Length > 0 Then
                objSheet.Cells((iRow + 1), "K") = dispNum(szData) & "千円"
            End If

            '受託に係る工事の実績額（元請）
            szData = getItemData(szFnameSjis, "GokeiKingakuMotoUci")
            If szData.Length > 0 Then
                objSheet.Cells((iRow + 1), "L") = dispNum(szData) & "千円"
            End If

            ' The last filled sheet is activated before Excel is shown; the caller relies on
            ' visible becoming True to keep Excel open.
            If bVisible = True Then
                'エクセル　を手動で操作の時
                objSheet.activate
                objExcel.visible = True

            End If

        Catch ex As Exception
            ' Excel stays invisible after an error, so 工事経歴書兵庫県ExOutMain quits it.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

    ''' <summary>
    ''' Circle over J9: it starts 1/6 of the cell width in from the left, is 60% of the width wide
    ''' and spans the full height; for a 60-point cell that is left+10, width 36.
    ''' </summary>
    Private Sub AddCriclePC(ByRef sheet As Object)

        Dim szRange0 As String = "J9"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0


        With sheet

            x1 = .Range(szRange0).Left + .Range(szRange0).Width / 6
            iWidth = .Range(szRange0).Width * 0.6
            y1 = .Range(szRange0).Top
            iHeight = .Range(szRange0).Height

        End With

        Call drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub

    ''' <summary>
    ''' Same geometry as AddCriclePC, one row lower at J10.
    ''' </summary>
    Private Sub AddShape法面処理(ByRef sheet As Object)

        Dim szRange0 As String = "J10"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet

            x1 = .Range(szRange0).Left + .Range(szRange0).Width / 6
            iWidth = .Range(szRange0).Width * 0.6
            y1 = .Range(szRange0).Top
            iHeight = .Range(szRange0).Height

        End With

        Call drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub

    ''' <summary>
    ''' Same geometry again, at J11.
    ''' </summary>
    Private Sub AddShape鋼橋上部(ByRef sheet As Object)

        Dim szRange0 As String = "J11"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet

            x1 = .Range(szRange0).Left + .Range(szRange0).Width / 6
            iWidth = .Range(szRange0).Width * 0.6
            y1 = .Range(szRange0).Top
            iHeight = .Range(szRange0).Height

        End With

        Call drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub


    Private Sub AddCricle税抜(ByRef sheet As Object)

        Dim szRange税抜 As String = "G5"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet

            x1 = .Range(szRange税抜).Left - .Range(szRange税抜).Width / 20
            iWidth = .Range(szRange税抜).Width / 2
            y1 = .Range(szRange税抜).Top
            iHeight = .Range(szRange税抜).Height

        End With

        Call drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub
    ''' <summary>
    ''' For F5 the oval starts 1/5 of the width in from the left and is half the width wide.
    ''' </summary>
    Private Sub AddCricle税込(ByRef sheet As Object)

        Dim szRange税込 As String = "F5"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet

            x1 = .Range(szRange税込).Left + .Range(szRange税込).Width / 5
            iWidth = .Range(szRange税込).Width / 2
            y1 = .Range(szRange税込).Top
            iHeight = .Range(szRange税込).Height

        End With

        Call drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub

    ''' <summary>
    ''' Draws nothing unless bgPrintImage is set; positions are Integer points, so fractional values
    ''' from the callers are rounded.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, x1 As Integer, y1 As Integer,
                              iWidth As Integer, iHeight As Integer)

        If bgPrintImage Then

            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)

                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Full transparency leaves only the black outline visible over the cell text.
                .Fill.Transparency = 1
                ' Named from the counter before it is incremented: with igKousinShpNum = 3 the
                ' shape becomes "KCSHAPE4" and the counter 4, so names follow one another.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True

            End With

            '図形の数を増やす
            igKousinShpNum += 1

        End If

    End Sub


    ''' <summary>
    ''' Writes szStr one character per cell across iColNum columns from szCol, stepping iColStep
    ''' columns through GetSzCol. Characters after iColNum go to row iRow2 when it is not 0, and
    ''' cells with no character are cleared. For "ABCDE" with iColNum 3: A B C, then D E and an
    ''' empty cell; anything beyond 2×iColNum is dropped.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)

        Dim i As Long
        Dim szChar As String
        Dim szAddr As String

        With sheet
            For i = 1 To iColNum

                If Len(szStr) >= i Then
                    szChar = Mid(szStr, i, 1)
                Else
                    szChar = ""
                End If
                szAddr = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szAddr).Value = szChar
            Next
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szChar = Mid(szStr, i + iColNum, 1)
                    Else
                        szChar = ""
                    End If
                    szAddr = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szAddr).Value = szChar
                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Counts items by probing r0c1, r1c1, … until a key is missing, so item keys must run without
    ''' gaps from 0. It then copies the template until there is one sheet per 13 items, returning
    ''' the count in iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)

        Dim iItemCount As Integer = 0
        Dim iSheetCnt As Integer = 0
        Dim iSheets As Integer = 0
        Dim szItem As String = ""
        Dim szData As String = ""

        'データ数（国交省工事経歴）　　　13   繰り返しデータは＋12

        '項目名の数をしらべる
        iItemCount = 0
        Do
            szItem = "r" & iItemCount & "c1"
            If existItemData(szFnameSjis, szItem) = False Then Exit Do
            iItemCount += 1
        Loop

        'シートが何枚必要かな
        iSheets = CInt(iItemCount / 13)
        ' Together with CInt's rounding this yields the ceiling: 27 items give 2.08 → 2, then 26 <
        ' 27 raises it to 3; 20 items give 1.54 → 2 and stay 2.
        If iSheets * 13 < iItemCount Then
            iSheets += 1
        End If

        'シートをコピーする
        For iSheetCnt = 2 To iSheets

            ' Each copy goes right after the previous one because sheet is reassigned to the new
            ' copy, keeping the sheets in page order; the caller's sheet variable ends on the last
            ' copy.
            sheet.Copy(after:=sheet)   '2枚目以降をオリジナルの右側にコピー

            szData = getSheetName(iSheetCnt - 1)

            ' The new copy is looked up by its expected name after a short pause, so the loop
            ' depends on Excel naming the copies as getSheetName does.
            Threading.Thread.Sleep(100)

            szData = getSheetName(iSheetCnt - 1)

            'コピーしたシートを設定
            sheet = objExcel.sheets(szData)

        Next

        '出力するシート数
        iNumSheet = iSheets

    End Sub
    ''' <summary>
    ''' Index 0 is the template itself; index n gives the template name followed by " (n+1)", so
    ''' index 2 gives "第二号 (3)".
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String

        Dim szSheetName As String

        If iSheetNo = 0 Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If

        Return szSheetName

    End Function

End Module
