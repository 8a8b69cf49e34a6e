''' <summary>
''' Excel alignment values are declared here because Excel is reached through late-bound COM
''' objects, so the interop enumerations are not available; only xlCenter is used in the shown code.
''' </summary>
Module ModKojiKeirekiHokkaido
    Const xlCenter = -4108  '中央揃え
    Const xlRight = -4152
    Const xlLeft = -4131    '左揃え
    ''' <summary>
    ''' Name given to the filled sheet. getSheetName builds the names of its copies from it, so
    ''' renaming the workbook sheet and locating the copies both depend on this value.
    ''' </summary>
    Const szgSheetNameOrg As String = "工事経歴書"
    Public Sub 工事経歴書北海道ExOutMain()

        ' The output workbook is a file copy of szgSrcFullPath, so nothing can be produced without
        ' it.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' An existing output is deleted rather than opened, so that File.Copy below does not fail
        ' on an existing target. Cancel leaves the old file untouched.
        If System.IO.File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？",
                      MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Try
                    ' Deletion fails while the workbook is open in Excel, which is why the message
                    ' asks the user to close it.
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If
        '作成日：2017/02/13
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Try

            ' Late-bound automation: every later member call on objExcel and its sheets is
            ' resolved at run time, so a typo only shows up as an exception in the surrounding
            ' Catch.
            Dim objExcel = CreateObject("Excel.Application")
            ' The copy is opened, never the source, so the source workbook stays unchanged.
            objExcel.workbooks.open(szgDstFullPath)

            'Sheet(1)は白紙のシート。2ページ目以降のテンプレートとして利用　2017/02/01
            objExcel.sheets(2).Name = szgSheetNameOrg

            工事経歴書ExOut(objExcel, True)

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    ''' <summary>
    ''' Fills one sheet per 14 items from the key/value data in tempSjis.txt. The work happens in
    ''' three steps: clone the template sheet, fill each sheet with its rows and its page subtotal,
    ''' then write the grand totals onto the last sheet. When bVisible is true, Excel is shown with
    ''' that last sheet active. On any error, Excel is quit.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim sztmpFilename As String = ""
        Dim szSheetName As String = szgSheetNameOrg
        Dim obj = Nothing
        Dim szStr As String = ""
        Dim szKonKingaku As String = ""
        Dim iRow As Integer = 0
        ' Set by 必要なシート数をコピー, which counts the sheets that exist after copying. The Do loop stops
        ' when iSheetNo reaches it.
        Dim iSheetNum As Integer = 0                    'シートのコピー数
        Dim iSheetNo As Integer = 0                     'シートの項目位置のシートNO
        Dim iSheetKoji As Integer = 0                   '工事件数
        Dim iItem As Integer = 0
        Dim szKonMei As String = ""
        Dim szKonKaisya As String = ""
        Dim iKonKingaku As Decimal = 0
        Dim iKonKingakuUati As Decimal = 0
        Dim iKonKingakuMoto As Decimal = 0
        Dim iKonKingakuMotoUti As Decimal = 0


        '一時ファイル名を作成　2016/02/20
        sztmpFilename = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(sztmpFilename)
        sztmpFilename &= "tempSjis.txt"
        If System.IO.File.Exists(sztmpFilename) = False Then
            MsgBox("ファイルがありません（" & sztmpFilename & "）",
                   MsgBoxStyle.Information, "エクセル出力")
            ExcelQuit(objExcel)
            Exit Sub
        End If


        Try

            'sheetを順に取得
            obj = objExcel.sheets(szSheetName)
            ' Shapes are removed before copying, so the copies start without circles and the
            ' circles drawn later appear only once per sheet.
            ModExcel.DeleteAddShape(obj)
            '必要なシート数をコピー
            必要なシート数をコピー(sztmpFilename, objExcel, obj, iSheetNum)
            'sheetを順に取得
            Do

                ' The sheet is fetched again by name on each pass. Sheet 0 uses the original name,
                ' and later sheets use the Excel copy names from getSheetName.
                obj = objExcel.sheets(szSheetName)
                With obj
                    ' Item rows start at 13 and each item uses two rows, so the 14 items on a
                    ' sheet fill rows 13, 15 … 39.
                    iRow = 13
                    '工事の種類　2017/02/08
                    szKonMei = getItemData(sztmpFilename, "KojiShurui")
                    If szKonMei.Length > 0 Then obj.Cells(6, "H") = szKonMei
                    '税抜き、税込み　2017/02/07
                    szStr = getItemData(sztmpFilename, "tax")
                    ' Only the exact values "nuki" and "komi" draw a circle. Any other value,
                    ' including empty, leaves the sheet unmarked.
                    If szStr = "nuki" Then
                        AddCricle税抜(obj)
                    ElseIf szStr = "komi" Then
                        AddCricle税込(obj)
                    End If
                    '内数表示をする工事の種類　土木一式'とび・土工・ｺﾝｸﾘｰﾄ'鋼構造物　2016/02/07
                    szStr = getItemData(sztmpFilename, "dispUchi")
                    ' The extra marker is drawn only when dispUchi is "true" and KojiShurui
                    ' matches one of the three listed names. Each name has its own target row at
                    ' AU10, AU11 or AU12.
                    If StrComp(szStr, "true") = 0 Then
                        Select Case szKonMei
                            Case "土木一式"
                                AddCriclePC(obj)
                            Case "とび・土工・ｺﾝｸﾘｰﾄ"
                                AddShape法面処理(obj)
                            Case "鋼構造物"
                                AddShape鋼橋上部(obj)
                        End Select
                    End If

                    '工事件数　確認
                    iSheetKoji = 0
                    iKonKingaku = 0
                    iKonKingakuUati = 0
                    iKonKingakuMoto = 0
                    iKonKingakuMotoUti = 0
                    For ii As Integer = 0 To 13
                        ' Items are numbered across all sheets. For example, on the second sheet
                        ' (iSheetNo 1), ii 0..13 reads items r14 to r27.
                        iItem = ii + (iSheetNo * 14)
                        szStr = "r" & iItem & "c4"
                        szStr = getItemData(sztmpFilename, szStr)
                        ' Only items whose c4 flag is "-1" are written, but iRow still advances
                        ' for unflagged items, so each item keeps its fixed two-row slot.
                        If szStr = "-1" Then

                            '工事名称、自社施工金額　2016/02/09
                            szStr = "r" & iItem & "c5"
                            szStr = getItemData(sztmpFilename, szStr)
                            If szStr.Length > 0 Then
                                ' The "<br>" marker in stored text becomes a real line break
                                ' inside the cell.
                                .Cells(iRow, "A") = szStr.Replace("<br>", vbCrLf)
                            End If
                            '職名　2017/02/13
                            szStr = "r" & iItem & "c7"
                            ' The value is kept in szKonKaisya because the amount branches below
                            ' compare it with "元請" to decide whether the amount also goes into the
                            ' 元請 subtotals.
                            szKonKaisya = getItemData(sztmpFilename, szStr)
                            If szKonKaisya.Length > 0 Then
                                obj.Cells(iRow, "H") = szKonKaisya

                                .Range("H" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '配置予定の技術者　有り
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c9")
                            ' Like c4, c9, c18 and c19 are flags where "-1" means set. Any other
                            ' value leaves the cell blank.
                            If StrComp(szStr, "-1") = 0 Then
                                .Cells(iRow, "J") = "JV"
                                .Range("J" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '工事内容　2017/02/23
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c12")
                            If szStr.Length > 0 Then
                                .Cells(iRow, "L") = szStr.Replace("<br>", vbCrLf)
                            End If
                            '配置予定日付　2017/02/23
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c14")
                            If szStr.Length > 0 Then
                                .Cells(iRow, "V") = szStr.Replace("<br>", vbCrLf)
                                .Range("V" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '表彰
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c16")
                            If szStr.Length > 0 Then
                                .Cells(iRow, "AA") = szStr.Replace("<br>", vbCrLf)
                                .Range("AA" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '入力担当者　2016/12/4
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c18")
                            If StrComp(szStr, "-1") = 0 Then
                                .Cells(iRow, "AF") = "レ"
                                .Range("AF" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '管理担当者　2016/12/4
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c19")
                            If StrComp(szStr, "-1") = 0 Then
                                .Cells(iRow, "AK") = "レ"
                                .Range("AK" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '自社施工　主-税込み、内訳
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c20")
                            szKonKingaku = getItemData(sztmpFilename, "r" & iItem & "c23")
                            ' When both c20 and c23 are present, the cell shows c23 in parentheses
                            ' above c20, and c23 is the amount that is summed. For example,
                            ' c20=1000 and c23=1100 display "(1,100)" over "1,000" and add 1100.
                            ' With c20 only, c20 is shown and summed. With c20 empty, nothing is
                            ' shown or counted.
                            If szStr.Length > 0 And szKonKingaku.Length > 0 Then
                                .Cells(iRow, "AP") = "(" & dispNum(szKonKingaku) & ")" & vbCrLf & dispNum(szStr)
                                ' The item count for the page counts only items that have a c20
                                ' amount, not every flagged row.
                                iSheetKoji = iSheetKoji + 1
                                iKonKingaku = iKonKingaku + nz(szKonKingaku)   '工事合計金額
                                If szKonKaisya = "元請" Then
                                    iKonKingakuMoto = iKonKingakuMoto + nz(szKonKingaku)
                                    '元請金額 utiwake
                                End If
                            ElseIf szStr.Length > 0 Then
                                .Cells(iRow, "AP") = dispNum(szStr)
                                iSheetKoji = iSheetKoji + 1
                                iKonKingaku = iKonKingaku + nz(szStr)   '工事合計金額
                                If szKonKaisya = "元請" Then
                                    iKonKingakuMoto = iKonKingakuMoto + nz(szStr)
                                    '元請金額 utiwake
                                End If
                            End If

                            '自社施工　内数-元請のもの　2017/02/23
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c26")
                            szKonKingaku = getItemData(sztmpFilename, "r" & iItem & "c29")
                            '元請　税込み內数

                            If szStr.Length > 0 And szKonKingaku.Length > 0 Then
                                .Cells(iRow, "AU") = "(" & dispNum(szKonKingaku) & ")" & vbCrLf & dispNum(szStr)
                                iKonKingakuUati = iKonKingakuUati + nz(szKonKingaku)   '工事合計金額
                                If szKonKaisya = "元請" Then
                                    iKonKingakuMotoUti = iKonKingakuMotoUti + nz(szKonKingaku)
                                    '元請金額 utiwake
                                End If
                            ElseIf szStr.Length > 0 Then
                                .Cells(iRow, "AU") = dispNum(szStr)
                                iKonKingakuUati = iKonKingakuUati + nz(szStr)
                                If szKonKaisya = "元請" Then
                                    iKonKingakuMotoUti = iKonKingakuMotoUti + nz(szStr)
                                    '元請金額 utiwake
                                End If
                            End If

                            '前回までに完成した工事　主-
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c32")
                            szKonKingaku = getItemData(sztmpFilename, "r" & iItem & "c33")
                            ' The first two characters of c32 go to AZ and the rest to BA. For
                            ' example, "abcde" gives "ab" and "cde". Values of two characters or
                            ' fewer, or a missing c33, write nothing.
                            If szStr.Length > 2 And szKonKingaku.Length > 0 Then
                                .Cells(iRow, "AZ") = Left(szStr, 2)
                                .Cells(iRow, "BA") = Mid(szStr, 3, szStr.Length - 2)
                                .Cells(iRow, "BC") = szKonKingaku

                            End If
                            '次回に完成した工事　件数
                            szStr = getItemData(sztmpFilename, "r" & iItem & "c35")
                            szKonKingaku = getItemData(sztmpFilename, "r" & iItem & "c36")
                            ' Same two-character split as above, applied to the c35/c36 pair in
                            ' columns BE, BF and BH.
                            If szStr.Length > 2 And szKonKingaku.Length > 0 Then
                                .Cells(iRow, "BE") = Left(szStr, 2)
                                .Cells(iRow, "BF") = Mid(szStr, 3, szStr.Length - 2)
                                .Cells(iRow, "BH") = szKonKingaku

                            End If
                        End If

                        iRow = iRow + 2
                    Next

                    ' The subtotal rows sit just below the last item row. Count and amounts go in
                    ' row 42, and the 元請 subtotals in row 43.
                    iRow = 42   '項目のオフセット
                    obj.Cells(iRow, "AK") = dispNum(iSheetKoji)
                    obj.Cells(iRow, "AP") = dispNum(iKonKingaku)
                    obj.Cells(iRow, "AU") = dispNum(iKonKingakuUati)
                    obj.Cells(iRow + 1, "AZ") = dispNum(iKonKingakuMoto)           '元請金額
                    obj.Cells(iRow + 1, "BE") = dispNum(iKonKingakuMotoUti)           '元請金額uti

                    iSheetNo = iSheetNo + 1
                    ' Checking after the fill means the first sheet is always filled, even when
                    ' iSheetNum is 0 because no r…c1 keys exist.
                    If iSheetNo >= iSheetNum Then Exit Do
                    szSheetName = getSheetName(iSheetNo)
                End With
            Loop
            ' Grand totals come directly from stored keys, not from the per-page sums, and are
            ' written once. obj still refers to the last sheet processed, so they land on the
            ' final page.
            iRow = 46   '総計欄
            szStr = getItemData(sztmpFilename, "GokeiKensu")
            obj.Cells(iRow, "AK") = dispNum(szStr)
            '総計金額　2017/02/23
            szStr = getItemData(sztmpFilename, "GokeiKingaku")
            obj.Cells(iRow, "AP") = dispNum(szStr)

            szStr = getItemData(sztmpFilename, "GokeiKingakuUci")
            ' Empty total keys leave their cells untouched, unlike the count and main amount,
            ' which are always written.
            If szStr.Length > 0 Then obj.Cells(iRow, "AU") = dispNum(szStr)
            '元請総額
            szStr = getItemData(sztmpFilename, "GokeiKingakuMoto")
            If szStr.Length > 0 Then obj.Cells(iRow + 1, "AZ") = dispNum(szStr)
            szStr = getItemData(sztmpFilename, "GokeiKingakuMotoUci")
            If szStr.Length > 0 Then obj.Cells(iRow + 1, "BE") = dispNum(szStr)

            If (bVisible = True) Then
                ' On success Excel is left running, with the workbook open, for the user to view
                ' and save.
                obj.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception

            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' Quitting here closes the partly filled workbook without a save prompt.
            ExcelQuit(objExcel)
            Exit Sub
        End Try

    End Sub
    Private Sub ExcelQuit(ByRef objExcel As Object)
        Try
            ' Turning alerts off first stops Quit from showing a save dialog. Exceptions are
            ' swallowed so that cleanup can run even on an Excel instance that is already failing.
            objExcel.DisplayAlerts = False
            objExcel.Quit()
        Catch
        End Try
    End Sub
    '経歴書のシェイプの描画　2017/02/13
    Private Sub AddCriclePC(ByRef sheet As Object)

        Dim szCellName As String = "AU10"
        Dim iCell_X1 As Integer = 0
        Dim iCell_Y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            iCell_X1 = .Range(szCellName).Left
        End With
        With sheet
            ' The circle starts at the left edge of AU10 and is four AU10 widths wide, so it
            ' covers about four cells of that row.
            iWidth = .Range(szCellName).Width * 4
        End With
        With sheet
            iCell_Y1 = .Range(szCellName).Top
        End With
        With sheet
            iHeight = .Range(szCellName).Height
        End With
        ' Cell positions are Double points assigned to Integer variables, so they are rounded to
        ' whole points before drawing.
        drawCircleExe(sheet, iCell_X1, iCell_Y1, iWidth, iHeight)
    End Sub
    '法面処理
    Private Sub AddShape法面処理(ByRef sheet As Object)

        Dim szCellName As String = "AU11"
        Dim iCell_X1 As Integer = 0
        Dim iCell_Y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            iCell_X1 = .Range(szCellName).Left
        End With
        With sheet
            ' Same geometry as AddCriclePC, one row lower at AU11.
            iWidth = .Range(szCellName).Width * 4
        End With
        With sheet
            iCell_Y1 = .Range(szCellName).Top
        End With
        With sheet
            iHeight = .Range(szCellName).Height
        End With
        drawCircleExe(sheet, iCell_X1, iCell_Y1, iWidth, iHeight)
    End Sub
    '鋼橋上部
    Private Sub AddShape鋼橋上部(ByRef sheet As Object)

        Dim szCellName As String = "AU12"
        Dim iCell_X1 As Integer = 0
        Dim iCell_Y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            iCell_X1 = .Range(szCellName).Left
        End With
        With sheet
            ' Same geometry as AddCriclePC, at AU12.
            iWidth = .Range(szCellName).Width * 4
        End With
        With sheet
            iCell_Y1 = .Range(szCellName).Top
        End With
        With sheet
            iHeight = .Range(szCellName).Height
        End With
        drawCircleExe(sheet, iCell_X1, iCell_Y1, iWidth, iHeight)

    End Sub
    '税抜の処理
    Private Sub AddCricle税抜(ByRef sheet As Object)
        Dim X As Integer = 0
        Dim y As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHight As Integer = 0

        With sheet
            X = .Range("W6").Left
        End With
        With sheet
            ' The tax circle covers two cell widths starting at W6. The tax-included variant below
            ' uses T6, so the two marks sit side by side on row 6.
            iWidth = .Range("W6").Width * 2
        End With
        With sheet
            y = .Range("W6").Top
        End With
        With sheet
            iHight = .Range("W6").Height
        End With
        drawCircleExe(sheet, X, y, iWidth, iHight)
    End Sub
    '税込みの処理
    Private Sub AddCricle税込(ByRef sheet As Object)
        Dim X As Integer = 0
        Dim y As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHight As Integer = 0

        With sheet
            X = .Range("T6").Left

        End With
        With sheet
            iWidth = .Range("T6").Width * 2
        End With
        With sheet
            y = .Range("T6").Top
        End With
        With sheet
            iHight = .Range("T6").Height
        End With
        drawCircleExe(sheet, X, y, iWidth, iHight)
    End Sub

    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        ' A fill transparency of 1 keeps the cell text visible under the circle. Nothing is drawn
        ' unless bgPrintImage is set.
        If bgPrintImage Then
            ' Fill transparency 1 keeps the cell text visible under the
            ' circle. Nothing is drawn unless bgPrintImage is set.
            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight) '楕円
                .Line.ForeColor.RGB = RGB(0, 0, 0) '黒
                .Fill.Transparency = 1
                ' Str puts a leading space before positive numbers, and Trim removes it, so names
                ' come out as KCSHAPE1, KCSHAPE2 and so on. The counter is shared across all
                ' sheets and increases only when a shape is actually drawn.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub
    ''' <summary>
    ''' Writes szStr one character per cell. The first iColNum characters go on row iRow1, and the
    ''' next iColNum go on row iRow2 when it is nonzero. Each cell is iColStep columns after the
    ''' previous one, counted from szCol through GetSzCol. Missing characters become empty strings,
    ''' which clears leftover cells. For example, "ABCDE" with iColNum 3 puts A, B, C on row 1 and
    ''' D, E, "" on row 2.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        '2列に半分ずつ入力 2016/07/13
        Dim iCol As Long
        Dim szSet As String
        Dim szColName As String

        With sheet
            For iCol = 1 To iColNum
                If Len(szStr) >= iCol Then
                    szSet = Mid(szStr, iCol, 1)
                Else
                    szSet = ""
                End If
                szColName = GetSzCol(szCol, (iCol - 1) * iColStep) & Trim(iRow1)
                .Range(szColName).Value = szSet
            Next iCol
            If iRow2 <> 0 Then
                For iCol = 1 To iColNum
                    If Len(szStr) >= iCol + iColNum Then
                        szSet = Mid(szStr, iCol + iColNum, 1)
                    Else
                        szSet = ""
                    End If
                    szColName = GetSzCol(szCol, (iCol - 1) * iColStep) & Trim(iRow2)
                    .Range(szColName).Value = szSet
                Next iCol
            End If
        End With
    End Sub
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iCnt As Integer = 0
        Dim iCnt2 As Integer = 0
        Dim iCopyPage As Integer = 0
        Dim szStr As String = ""
        Dim szSheetName As String = ""
        '必要な頁数
        iCnt = 0
        ' Counts consecutive items from r0c1 upward and stops at the first missing key, so a gap
        ' in numbering ends the count early.
        Do
            szStr = "r" & iCnt & "c1"
            If existItemData(szFnameSjis, szStr) = False Then Exit Do
            iCnt = iCnt + 1
        Loop
        ' The division gives a Double, and CInt rounds it to the nearest even integer. The check
        ' on the next line rounds up when CInt rounded down. For example, 30 items give 2.14, CInt
        ' makes 2, and 28 < 30 makes 3 pages. 21 items give 1.5, CInt makes 2, and the check
        ' leaves 2.
        iCopyPage = CInt(iCnt / 14)  '整数
        If iCopyPage * 14 < iCnt Then iCopyPage = iCopyPage + 1
        'シートをコピー
        For iCnt2 = 2 To iCopyPage
            ' Each copy goes right after the previous copy, and sheet is then pointed at the new
            ' copy. This keeps the copies in page order, and Excel names them "工事経歴書 (2)", "(3)"
            ' and so on, matching getSheetName.
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(iCnt2 - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(iCnt2 - 1)
            ' Because sheet is ByRef, the caller's obj ends up on the last copy. The fill loop
            ' does not rely on this, since it looks each sheet up by name.
            sheet = objExcel.sheets(szSheetName)
        Next
        iNumSheet = iCopyPage
    End Sub
    ''' <summary>
    ''' Page 0 is the renamed original sheet. Page n is Excel's default copy name with n+1, so page
    ''' 1 is "工事経歴書 (2)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szSheetName As String

        If iSheetNo = 0 Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = "工事経歴書 (" & Trim(iSheetNo + 1) & ")"
        End If
        getSheetName = szSheetName
    End Function

End Module
