''' <summary>
''' Fills a copy of an Excel workbook with a list of works read from a temporary key/value text
''' file, driving Excel late-bound through COM. The entry routine copies the source workbook to the
''' destination path, asking before it overwrites, then opens the copy in Excel and passes it to the
''' writer. The writer counts the data rows and duplicates the template sheet so that each sheet
''' holds 13 rows. It then fills one sheet at a time: rows 8 to 20, per-sheet totals in rows 22 and
''' 23, and file-wide totals in rows 25 and 26 of the last sheet. Header choices are marked with
''' transparent ovals, which are drawn only when the shared bgPrintImage flag is set and are
''' numbered by the shared igKousinShpNum counter.
''' </summary>
Module ModKojiKeirekiFukushima

    ''' <summary>
    ''' Excel horizontal-alignment values for the HorizontalAlignment property on cells below; they
    ''' are declared here because Excel is late-bound and gives no named constants.
    ''' </summary>
    Const xlCenter = &HFFFFEFF4
    Const xlRight = &HFFFFEFC8
    Const xlLeft = &HFFFFEFDD

    ''' <summary>
    ''' Name of the template sheet in the workbook; getSheetName derives the names of its copies
    ''' from this name.
    ''' </summary>
    Const szgSheetNameOrg As String = "Sheet1"

    Public Sub 工事経歴書福島県ExOutMain()
        Dim objExcel
        Dim bExist As Boolean

        ' szgSrcFullPath and szgDstFullPath are module-level paths set before this runs; only the
        ' copy at the destination is opened, never the source workbook.
        If Not System.IO.File.Exists(szgSrcFullPath) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        'すでにファイルがあるか
        bExist = System.IO.File.Exists(szgDstFullPath)
        If bExist Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", vbOKCancel, "エクセル出力") = vbCancel Then
                Exit Sub
            Else
                Try
                    ' Deleting first lets File.Copy below succeed, because Copy without overwrite
                    ' throws when the target exists; the message assumes the failure comes from
                    ' the workbook being open.
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If
        ' This is outside any Try, so an exception from the copy goes up to the caller.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try
            ' Starts Excel and opens the copied workbook in it; the window stays hidden until
            ' 工事経歴書ExOut sets visible.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)

            工事経歴書ExOut(objExcel, True)

        Catch excep As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Needs the destination workbook already open in objExcel, with a sheet named szgSheetNameOrg.
    ''' If the data file is missing it quits Excel without prompts; on any other error it leaves
    ''' Excel open and visible.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szSrcFullPathSjis As String 'ｓｊｉｓで保存されたテキストファイル
        Dim szSheetName As String = szgSheetNameOrg
        Dim sheet = Nothing
        Dim szData As String = ""
        Dim szDataKingaku As String = ""
        Dim iRowOffset As Integer = 0
        Dim iSheetNum As Integer = 0 '必要なシートの合計枚数
        Dim iSheetLoop As Integer = 0
        ' Rows per sheet; this must agree with the 13 in 必要なシート数をコピー and with the template's data
        ' rows 8 to 20.
        Const iRowLength As Integer = 13
        Dim iRowAct As Integer = 0
        Dim szKojiShurui As String = ""
        Dim szCompName As String = ""
        Dim iCountKomaWidth As Integer = 0
        ' These four sums are per sheet: they are reset at the start of each sheet and written to
        ' its rows 22 and 23. The Moto sums only take rows whose client text is 元請.
        Dim lKeiyakuKingakuGokei As Decimal = 0 '請負金額合計
        Dim lKeiyakuKingakuUchiGokei As Decimal = 0 'うち請負代金額合計
        Dim lKeiyakuKingakuGokeiMoto As Decimal = 0 '受注工事金額（元請）の場合の請負金額合計
        Dim lKeiyakuKingakuUchiGokeiMoto As Decimal = 0 ' うち請負代金額合計（元請）

        '一時ファイルパス決定・存在チェック
        szSrcFullPathSjis = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szSrcFullPathSjis)
        szSrcFullPathSjis &= "tempSjis.txt"
        ' The data file comes from an earlier step; without it nothing can be filled, so Excel is
        ' closed again.
        If Not System.IO.File.Exists(szSrcFullPathSjis) Then
            MsgBox("ファイルがありません（" & szSrcFullPathSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            objExcel.DisplayAlerts = False
            objExcel.Quit()
            Exit Sub
        End If
        Try
            'とりあえず、デフォルトシートをコピー
            sheet = objExcel.sheets(szSheetName)
            ' Runs on the template before any copy is made, so its effect carries into every copy.
            ModExcel.DeleteAddShape(sheet)
            必要なシート数をコピー(szSrcFullPathSjis, objExcel, sheet, iSheetNum)
            Do
                ' On the first pass this is the template; later passes use the name set by
                ' getSheetName at the end of the loop.
                sheet = objExcel.sheets(szSheetName)
                With sheet
                    'ヘッダー
                    iRowAct = 8
                    ' The header and its marks are written on every sheet, not only the first.
                    szKojiShurui = getItemData(szSrcFullPathSjis, "KojiShurui")
                    If szKojiShurui.Length > 0 Then
                        .Cells(3, "C") = szKojiShurui
                    End If
                    '税込み　税抜き
                    szData = "tax"
                    szData = getItemData(szSrcFullPathSjis, szData)
                    ' Any value other than nuki or komi draws no tax circle.
                    Select Case szData
                        Case "nuki"
                            AddCricle税抜(sheet)
                        Case "komi"
                            AddCricle税込(sheet)
                    End Select
                    'うち
                    szData = "dispUchi"
                    szData = getItemData(szSrcFullPathSjis, szData)
                    ' A mark is drawn only when the value equals "true" and the work type is one
                    ' of the three listed; other work types get no mark.
                    If StrComp(szData, "true") = 0 Then
                        Select Case szKojiShurui
                            Case "土木一式"
                                AddCriclePC(sheet)
                            Case "とび・土工・ｺﾝｸﾘｰﾄ"
                                AddShape法面処理(sheet)
                            Case "鋼構造物"
                                AddShape鋼橋上部(sheet)
                        End Select
                    End If

                    iCountKomaWidth = 0
                    lKeiyakuKingakuGokei = 0
                    lKeiyakuKingakuUchiGokei = 0
                    lKeiyakuKingakuGokeiMoto = 0
                    lKeiyakuKingakuUchiGokeiMoto = 0

                    ' Each sheet covers file rows iSheetLoop*13 to iSheetLoop*13+12; for example
                    ' the second sheet (iSheetLoop 1) reads r13 to r25 into sheet rows 8 to 20.
                    For ii As Integer = 0 To iRowLength - 1
                        iRowOffset = ii + iSheetLoop * iRowLength
                        '連番=-1（行は表示する）
                        szData = "r" & iRowOffset & "c4"
                        szData = getItemData(szSrcFullPathSjis, szData)
                        ' Only rows with -1 in column 4 are written. iRowAct still advances for
                        ' skipped rows, so each file row keeps its fixed sheet row.
                        If szData = "-1" Then
                            '工事名
                            szData = "r" & iRowOffset & "c5"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If szData.Length > 0 Then
                                ' Line breaks are stored as <br> and become line breaks inside the
                                ' cell.
                                .Cells(iRowAct, "A") = szData.Replace("<br>", vbCrLf)
                            End If
                            '発注者
                            szData = "r" & iRowOffset & "c7"
                            ' Kept in szCompName because the amount steps below compare it with 元請
                            ' to build the Moto totals.
                            szCompName = getItemData(szSrcFullPathSjis, szData)
                            If szCompName.Length > 0 Then
                                .Cells(iRowAct, "B") = szCompName
                                .range("B" & iRowAct).HorizontalAlignment = xlCenter
                            End If
                            '代理請負（常に0?）
                            szData = "r" & iRowOffset & "c9"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If StrComp(szData, "-1") = 0 Then
                                .Cells(iRowAct, "C") = "JV"
                                .range("C" & iRowAct).HorizontalAlignment = xlCenter
                            End If
                            '下請負（行政区分？！）
                            szData = "r" & iRowOffset & "c12"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If szData.Length > 0 Then
                                .Cells(iRowAct, "D") = szData.Replace("<br>", vbCrLf)
                            End If
                            '住所
                            szData = "r" & iRowOffset & "c14"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If szData.Length > 0 Then
                                .Cells(iRowAct, "G") = szData.Replace("<br>", vbCrLf)
                                .range("G" & iRowAct).HorizontalAlignment = xlCenter
                            End If
                            '配置（加算点）
                            szData = "r" & iRowOffset & "c16"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If szData.Length > 0 Then
                                .Cells(iRowAct, "J") = szData.Replace("<br>", vbCrLf)
                                .range("J" & iRowAct).HorizontalAlignment = xlCenter
                            End If
                            '本工事
                            szData = "r" & iRowOffset & "c18"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If StrComp(szData, "-1") = 0 Then
                                .Cells(iRowAct, "K") = "レ"
                                .range("K" & iRowAct).HorizontalAlignment = xlCenter
                            End If
                            '共同企業体
                            szData = "r" & iRowOffset & "c19"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            If StrComp(szData, "-1") = 0 Then
                                .Cells(iRowAct, "L") = "レ"
                                .range("L" & iRowAct).HorizontalAlignment = xlCenter
                            End If
                            '請負金額
                            szData = "r" & iRowOffset & "c20"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            szDataKingaku = "r" & iRowOffset & "c23"
                            szDataKingaku = getItemData(szSrcFullPathSjis, szDataKingaku)
                            ' With both values present, the cell shows the c23 value in brackets
                            ' above the c20 value, and the totals add the bracketed c23 value.
                            ' With only c20, that value is shown and added. A row with only c23
                            ' writes and adds nothing.
                            If szData.Length > 0 And szDataKingaku.Length > 0 Then
                                .Cells(iRowAct, "N") = "(" & dispNum(szDataKingaku) & ")" & vbCrLf & dispNum(szData)
                                .Range("N" & Trim(iRowAct)).HorizontalAlignment = xlRight
                                ' Counts the rows that have an amount; the count is written in row
                                ' 22, column L.
                                iCountKomaWidth = iCountKomaWidth + 1
                                lKeiyakuKingakuGokei = lKeiyakuKingakuGokei + nz(szDataKingaku)
                                If StrComp(szCompName, "元請") = 0 Then
                                    lKeiyakuKingakuGokeiMoto = lKeiyakuKingakuGokeiMoto + nz(szDataKingaku)
                                End If
                            ElseIf szData.Length > 0 Then
                                .Cells(iRowAct, "N") = dispNum(szData)
                                .Range("N" & Trim(iRowAct)).HorizontalAlignment = xlRight
                                iCountKomaWidth = iCountKomaWidth + 1
                                lKeiyakuKingakuGokei = lKeiyakuKingakuGokei + nz(szData)
                                If StrComp(szCompName, "元請") = 0 Then
                                    lKeiyakuKingakuGokeiMoto = lKeiyakuKingakuGokeiMoto + nz(szData)
                                End If
                            End If
                            'うち請負代金の額（ひ）
                            szData = "r" & iRowOffset & "c26"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            szDataKingaku = "r" & iRowOffset & "c29"
                            szDataKingaku = getItemData(szSrcFullPathSjis, szDataKingaku)
                            ' Same rule as the contract amount, using columns 26 and 29, but with
                            ' no row count.
                            If szData.Length > 0 And szDataKingaku.Length > 0 Then
                                .Cells(iRowAct, "P") = "(" & dispNum(szDataKingaku) & ")" & vbCrLf & dispNum(szData)
                                .Range("P" & Trim(iRowAct)).HorizontalAlignment = xlRight
                                lKeiyakuKingakuUchiGokei = lKeiyakuKingakuUchiGokei + nz(szDataKingaku)
                                If StrComp(szCompName, "元請") = 0 Then
                                    lKeiyakuKingakuUchiGokeiMoto = lKeiyakuKingakuUchiGokeiMoto + nz(szDataKingaku)
                                End If
                            ElseIf szData.Length > 0 Then
                                .Cells(iRowAct, "P") = dispNum(szData)
                                .Range("P" & Trim(iRowAct)).HorizontalAlignment = xlRight
                                lKeiyakuKingakuUchiGokei = lKeiyakuKingakuUchiGokei + nz(szData)
                                If StrComp(szCompName, "元請") = 0 Then
                                    lKeiyakuKingakuUchiGokeiMoto = lKeiyakuKingakuUchiGokeiMoto + nz(szData)
                                End If
                            End If
                            '工期自
                            szData = "r" & iRowOffset & "c32"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            szDataKingaku = "r" & iRowOffset & "c33"
                            szDataKingaku = getItemData(szSrcFullPathSjis, szDataKingaku)
                            ' The first value is split: its first two characters go to R and the
                            ' rest to S, so "AB123" gives "AB" and "123". This is written only if
                            ' the value is longer than two characters and the second value is
                            ' present.
                            If szData.Length > 2 And szDataKingaku.Length > 0 Then
                                .Cells(iRowAct, "R") = Left(szData, 2)
                                .Cells(iRowAct, "S") = Mid(szData, 3, szData.Length - 2)
                                .Cells(iRowAct, "U") = szDataKingaku
                            End If
                            '工期至ｓ
                            szData = "r" & iRowOffset & "c35"
                            szData = getItemData(szSrcFullPathSjis, szData)
                            szDataKingaku = "r" & iRowOffset & "c36"
                            szDataKingaku = getItemData(szSrcFullPathSjis, szDataKingaku)
                            ' The same split for the end of the work period, into W, X and Z.
                            If szData.Length > 2 And szDataKingaku.Length > 0 Then
                                .Cells(iRowAct, "W") = Left(szData, 2)
                                .Cells(iRowAct, "X") = Mid(szData, 3, szData.Length - 2)
                                .Cells(iRowAct, "Z") = szDataKingaku
                            End If
                        End If
                        ' Advances for every file row, written or not.
                        iRowAct = iRowAct + 1
                    Next
                    '合計
                    iRowAct = 22
                    .Cells(iRowAct, "L") = dispNum(iCountKomaWidth)
                    .Cells(iRowAct, "N") = dispNum(lKeiyakuKingakuGokei)
                    .Cells(iRowAct, "P") = dispNum(lKeiyakuKingakuUchiGokei)
                    .Cells(iRowAct + 1, "R") = dispNum(lKeiyakuKingakuGokeiMoto)
                    .Cells(iRowAct + 1, "W") = dispNum(lKeiyakuKingakuUchiGokeiMoto)
                    iSheetLoop = iSheetLoop + 1
                    ' An iSheetNum of 0 (no data rows) still exits after the first pass, so the
                    ' template sheet is always filled once.
                    If iSheetLoop >= iSheetNum Then
                        Exit Do
                    End If
                    ' The next pass fetches the copy named for iSheetLoop; for example, 1 gives
                    ' "Sheet1 (2)".
                    szSheetName = getSheetName(iSheetLoop)
                End With
            Loop
            ' After the loop, sheet is the last sheet filled, so the file-wide totals appear only
            ' there.
            With sheet
                iRowAct = 25
                szData = "GokeiKensu"
                szData = getItemData(szSrcFullPathSjis, szData)
                ' GokeiKensu and GokeiKingaku are written even when empty, unlike the three
                ' optional totals below.
                .Cells(iRowAct, "L") = dispNum(szData)
                szData = "GokeiKingaku"
                szData = getItemData(szSrcFullPathSjis, szData)
                .Cells(iRowAct, "N") = dispNum(szData)
                szData = "GokeiKingakuUci"
                szData = getItemData(szSrcFullPathSjis, szData)
                If szData.Length > 0 Then
                    .Cells(iRowAct, "P") = dispNum(szData)
                End If
                szData = "GokeiKingakuMoto"
                szData = getItemData(szSrcFullPathSjis, szData)
                If szData.Length > 0 Then
                    .Cells(iRowAct + 1, "R") = dispNum(szData)
                End If
                szData = "GokeiKingakuMotoUci"
                szData = getItemData(szSrcFullPathSjis, szData)
                If szData.Length > 0 Then
                    .Cells(iRowAct + 1, "W") = dispNum(szData)
                End If
            End With
            If bVisible Then
                ' The last sheet is activated before Excel is shown, so the user sees the
                ' file-wide totals first.
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' The partly filled workbook stays open and visible, and the Excel instance is not
            ' quit.
            objExcel.visible = True
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ' 円を追加（PC請負工事）　発注区分
    Private Sub AddCriclePC(ByRef sheet)
        ' Oval 1.2 times the width of P6 and half its height, with its top half a height below
        ' P6's top. The other two subcategory marks have the same size but offsets of 1.8 and 2.5
        ' half-heights, so the three stack downward. Example: P6 at top 100 with height 30 gives
        ' tops of 115, 127 and 137.5, which is rounded when stored as Integer.
        Dim szAddr As String = "P6"
        Dim n1 As Integer = 0
        Dim n2 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            ' Excel gives positions in points as Doubles; assigning them to Integer rounds them.
            n1 = .Range(szAddr).Left
            iWidth = .Range(szAddr).Width * 1.2
            n2 = .Range(szAddr).Top
            iHeight = .Range(szAddr).Height / 2
        End With
        n2 = n2 + iHeight
        drawCircleExe(sheet, n1, n2, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Same size as the PC mark, placed 1.8 half-heights below P6's top.
    ''' </summary>
    Private Sub AddShape法面処理(ByRef sheet)
        Dim szAddr As String = "P6"
        Dim n1 As Integer = 0
        Dim n2 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            n1 = .Range(szAddr).Left
            iWidth = .Range(szAddr).Width * 1.2
            n2 = .Range(szAddr).Top
            iHeight = .Range(szAddr).Height / 2
        End With
        n2 = n2 + iHeight * 1.8
        drawCircleExe(sheet, n1, n2, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Same size as the PC mark, placed lowest, 2.5 half-heights below P6's top.
    ''' </summary>
    Private Sub AddShape鋼橋上部(ByRef sheet)
        Dim szAddr As String = "P6"
        Dim n1 As Integer = 0
        Dim n2 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            n1 = .Range(szAddr).Left
            iWidth = .Range(szAddr).Width * 1.2
            n2 = .Range(szAddr).Top
            iHeight = .Range(szAddr).Height / 2
        End With
        n2 = n2 + iHeight * 2.5
        drawCircleExe(sheet, n1, n2, iWidth, iHeight)
    End Sub

    '税抜
    Private Sub AddCricle税抜(ByRef sheet)
        ' The oval covers cell I3 exactly and marks the tax-excluded option; the tax-included mark
        ' uses G3 instead.
        Dim szAddr As String = "I3"
        Dim n1 As Integer = 0
        Dim n2 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            n1 = .Range(szAddr).Left
            iWidth = .Range(szAddr).Width
            n2 = .Range(szAddr).Top
            iHeight = .Range(szAddr).Height
        End With
        drawCircleExe(sheet, n1, n2, iWidth, iHeight)
    End Sub

    '税込
    Private Sub AddCricle税込(ByRef sheet)
        ' The oval covers cell G3 exactly and marks the tax-included option.
        Dim szAddr As String = "G3"
        Dim n1 As Integer = 0
        Dim n2 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            n1 = .Range(szAddr).Left
            iWidth = .Range(szAddr).Width
            n2 = .Range(szAddr).Top
            iHeight = .Range(szAddr).Height
        End With
        drawCircleExe(sheet, n1, n2, iWidth, iHeight)
    End Sub


    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        ' Every mark in this module goes through here, so when bgPrintImage is off none is drawn.
        If Not bgPrintImage Then
            Exit Sub
        End If


        ' Full fill transparency keeps the cell text beneath it visible.
        With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            .Line.ForeColor.RGB = RGB(0, 0, 0)
            ' Transparency 1 leaves only the black outline, so the printed choice shows through as
            ' a circle.
            .Fill.Transparency = 1
            ' Names run KCSHAPE1, KCSHAPE2 and so on, because igKousinShpNum is shared and is only
            ' increased after a shape is added.
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            .Line.Visible = True
        End With
        igKousinShpNum = igKousinShpNum + 1

    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell across iColNum cells in row iRow1, stepping iColStep
    ''' columns from szCol; if iRow2 is not 0, characters iColNum+1 to 2*iColNum go to row iRow2.
    ''' Cells past the end of the string are blanked. Example: "12345" with iColNum 3 puts 1, 2, 3
    ''' in the first row and 4, 5 and an empty value in the second.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim ii As Long
        Dim szS As String
        Dim szAddr As String

        With sheet
            For ii = 1 To iColNum
                If Len(szStr) >= ii Then
                    szS = Mid(szStr, ii, 1)
                Else
                    szS = ""
                End If
                ' GetSzCol gets the start column and an offset of (ii-1)*iColStep columns.
                szAddr = GetSzCol(szCol, (ii - 1) * iColStep) & Trim(iRow1)
                .range(szAddr).Value = szS
            Next
            If iRow2 <> 0 Then
                For ii = 1 To iColNum
                    If Len(szStr) >= ii + iColNum Then
                        szS = Mid(szStr, ii + iColNum, 1)
                    Else
                        szS = ""
                    End If
                    szAddr = GetSzCol(szCol, (ii - 1) * iColStep) & Trim(iRow2)
                    .range(szAddr).Value = szS
                Next
            End If
        End With
    End Sub


    ''' <summary>
    ''' Counts data rows by probing r0c1, r1c1 and so on until a key is missing, so a gap in the
    ''' numbering ends the count. It then copies the template so there is one sheet per 13 rows, and
    ''' returns the sheet count through iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim ii As Integer = 0
        Dim jj As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim szKey As String = ""
        Dim szSheetName As String = ""
        ii = 0
        Do
            szKey = "r" & ii & "c1"
            If Not existItemData(szFnameSjis, szKey) Then
                Exit Do
            End If
            ii = ii + 1
        Loop
        ' Dividing with / gives a Double that is rounded when assigned, and the check below turns
        ' the result into a ceiling. For example, 19 rows gives 1.46, rounded to 1, and since 13 <
        ' 19 it becomes 2; 20 rows gives 1.54, rounded to 2, and stays 2; 0 rows gives 0.
        iSheetNum = ii / 13
        If iSheetNum * 13 < ii Then
            iSheetNum = iSheetNum + 1
        End If
        For ii = 2 To iSheetNum
            ' Each copy is placed after the previous one, and sheet then moves to the new copy, so
            ' the sheets stay in order Sheet1, Sheet1 (2), Sheet1 (3).
            sheet.Copy(After:=sheet)
            szSheetName = getSheetName(ii - 1)
            Threading.Thread.Sleep(100)
            szSheetName = getSheetName(ii - 1)
            ' Looks up the new copy by the name Excel gives it by default, so this depends on
            ' getSheetName matching that naming.
            sheet = objExcel.sheets(szSheetName)
        Next
        iNumSheet = iSheetNum
    End Sub

    ''' <summary>
    ''' 0 maps to the template, and any n &gt; 0 maps to "Sheet1 (n+1)"; for example, 2 gives
    ''' "Sheet1 (3)". Both the copying step and the filling loop use this, so they agree on names.
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szSheetName As String
        If iSheetNo = 0 Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = "Sheet1 (" & Trim(iSheetNo + 1) & ")"
        End If
        getSheetName = szSheetName
    End Function

End Module
