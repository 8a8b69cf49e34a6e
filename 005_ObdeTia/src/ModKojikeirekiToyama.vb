' Builds a filled-in workbook from a template. The entry routine copies the template workbook at
' szgSrcFullPath to szgDstFullPath, opens the copy in Excel through late-bound COM, and passes it
' to the fill routine. The fill routine reads keyed items from a temporary text file through
' getItemData. It first copies the template sheet until there is one sheet per 13 detail items. It
' then fills each sheet in turn with the header, ovals marking chosen options, up to 13 detail
' rows and per-sheet totals. Grand totals read from the same file go on the last sheet.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Ionic.Zip

Module ModKojikeirekiToyama

    ''' <summary>
    ''' Excel horizontal-alignment enumeration values. The workbook is driven through Object-typed
    ''' late binding, so they are written as plain integers here.
    ''' </summary>
    Private Const xlCenter As Integer = -4108
    Private Const xlRight As Integer = -4152
    Private Const xlLeft As Integer = -4131

    ''' <summary>
    ''' Border index and line style used to draw a single bottom border under A8:E8 after the
    ''' underline of row 8 is removed.
    ''' </summary>
    Private Const XlEdgeBottom As Integer = 9 'http://msdn.microsoft.com/ja-jp/library/microsoft.office.interop.excel.xlbordersindex(v=office.11).aspx
    Private Const xlContinuous As Integer = 1

    ''' <summary>
    ''' Name of the template sheet. Copies of it are found through getSheetName, which derives their
    ''' names from this one.
    ''' </summary>
    Private Const szgSheetNameOrg As String = "Sheet1"

    ''' <summary>
    ''' Entry point. It stops early if the template is missing, or if the user cancels overwriting
    ''' an existing output file. It also stops if the existing file cannot be deleted. File.Copy
    ''' sits outside the Try, so an exception from the copy reaches the caller instead of the
    ''' message box.
    ''' </summary>
    Public Sub 工事経歴書富山県ExOutMain()
        Dim bRet As Boolean
        Dim objExcel As Object

        '入力データファイルの存在チェック
        If Not System.IO.File.Exists(szgSrcFullPath) Then
            MsgBox("元になるエクセルファイルがありませんでした", vbInformation)
            Return
        End If

        '前のファイルがあったら消す
        If System.IO.File.Exists(szgDstFullPath) Then
            ' Cancel returns at once and leaves the existing output file untouched.
            Dim result = MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力")
            If result = vbCancel Then
                Return
            End If
            ' Delete throws while the file is held open, for example by Excel. The user is told to
            ' close it, and nothing is copied.
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                Return
            End Try
        End If

        'テンプレートファイルをコピー
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        ' Any failure in starting Excel, opening the copy or filling it ends in one generic
        ' message.
        Try
            '次いでエクセルオープン
            objExcel = CreateObject("Excel.Application")

            'エクセルで開く
            objExcel.workbooks.open(szgDstFullPath)

            'ここでエクセル出力モジュールを呼び出し
            工事経歴書ExOut(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub



    ''' <summary>
    ''' Fills the opened workbook in place. On success Excel is left running for the user, and it is
    ''' made visible when bVisible is True. On a missing input file or an exception, QuitExcel is
    ''' called.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Const szTmpFname As String = "tempSjis.txt"
        Dim szfname As String
        Dim szSheet As String = szgSheetNameOrg
        Dim objSheet As Object = Nothing
        Dim s As String = ""
        Dim sVal As String = ""
        Dim i As Integer = 0        'エクセルの行用
        Dim iSheetNo As Integer = 0
        Dim iNumSheet As Integer = 0    '必要なシートの数
        Dim iLoop As Integer = 0
        Dim iRowOfs As Integer = 0  'テキストデータの行位置用
        Dim szSeko As String = ""
        Dim szSekoKojiName As String = ""
        Dim iDispKensu As Integer = 0  '工実ごとの件数を表示する際に使用
        Dim decgKingaku As Decimal = 0
        Dim decgUchi As Decimal = 0
        Dim decgMoto As Decimal = 0
        Dim decgMotoUchi As Decimal = 0
        Dim szCellPos As String = ""
        Dim cult As New Globalization.CultureInfo("ja-JP", False) '和暦出力用
        cult.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar


        ' The item file is tempSjis.txt in the temp folder. Every getItemData and existItemData
        ' call below reads this one path.
        szfname = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szfname)
        szfname = szfname & szTmpFname
        If Not System.IO.File.Exists(szfname) Then
            MsgBox("ファイルがありません（" + szfname + "）", MsgBoxStyle.Information, "エクセル出力")
            QuitExcel(objExcel)
            Return
        End If

        ' Existing added shapes on the template are deleted before it is copied, so the copies
        ' start without them.
        Try
            'まずシートごとのヘッダ部分のコピーを何枚もシートを追加
            objSheet = objExcel.sheets(szSheet)
            ModExcel.DeleteAddShape(objSheet)
            必要なシート数をコピー(szfname, objExcel, objSheet, iNumSheet)

            Dim osht As Object
            ' One pass per sheet, with iSheetNo as the page index. The exit test comes after the
            ' sheet is filled, so at least the template sheet is filled even when iNumSheet is 0.
            Do While (True)
                '最初にシートを取得して基本位置を設定。
                objSheet = objExcel.sheets(szSheet)
                ' osht still points at the last filled sheet after the loop, which is where the
                ' grand totals are written.
                osht = objSheet
                'ここで日付を入れる
                If (isDateEx(szgKimatubi)) Then
                    Dim dtmp As Date = szgKimatubi
                    ' Start of the period is one year back and one day later. DateSerial rolls
                    ' excess days into the next month, so month 3, day 31 of year Y gives
                    ' DateSerial(Y-1, 3, 32), which is month 4, day 1 of Y-1.
                    Dim dtPrev As Date = DateSerial(Year(dtmp) - 1, Month(dtmp), dtmp.Day + 1) '期首取るのに手間取った
                    osht.Cells(4, "J") = "自　" & dtPrev.ToString("g y 年 M 月 d 日", cult)
                    osht.Cells(5, "J") = "至　" & dtmp.ToString("g y 年 M 月 d 日", cult)
                End If
                osht.Cells(7, "J") = szgCorp

                i = 15  '本来の先頭は14なんだけど、元請下請名や委任先が最終行にかぶるため

                'A8:Z8にアンダーラインがあるので削除
                osht.Range("A8:Z8").MergeCells = False
                osht.Range("A8:Z8").Font.Underline = False
                osht.Range("A8:E8").Borders(XlEdgeBottom).LineStyle = xlContinuous
                osht.Range("A8").Value = "（建設工事の種類）"
                osht.Range("E8").Value = "工事"
                osht.Range("E8").HorizontalAlignment = xlRight
                osht.Range("F8").Value = " （　税込　・　"
                osht.Range("G8").Value = "税抜　）"

                szCellPos = "D8"
                osht.Range(szCellPos).HorizontalAlignment = xlCenter

                'ここで工事種類を設定。工事種類の「土木一式」のように○で囲う必要あり。
                szSekoKojiName = ModExcel.getItemData(szfname, "KojiShurui")
                osht.Range(szCellPos).Value = szSekoKojiName

                '税込か税抜きかに丸を付ける
                szSeko = ModExcel.getItemData(szfname, "tax")
                ' Any value other than "nuki" or "komi", including empty, draws no tax oval.
                Select Case szSeko
                    Case "nuki"
                        AddCricle税抜(objSheet)
                    Case "komi"
                        AddCricle税込(objSheet)
                End Select


                'ここで内数を表示するなら内数の丸を追加
                szSeko = ModExcel.getItemData(szfname, "dispUchi")
                ' StrComp here uses the module's compare mode, and the default is binary, so only
                ' the exact lowercase "true" enables the inner-count ovals. Only three work kinds
                ' get one, in J12, J13 or J14 respectively.
                If StrComp(szSeko, "true") = 0 Then
                    Select Case szSekoKojiName
                        Case "土木一式"
                            AddCriclePC(objSheet)
                        Case "とび・土工・ｺﾝｸﾘｰﾄ"
                            AddShape法面処理(objSheet)
                        Case "鋼構造物"
                            AddShape鋼橋上部(objSheet)
                    End Select
                End If

                'ここまでに基本情報設定して、明細に入る
                iDispKensu = 0
                decgKingaku = 0
                decgUchi = 0
                decgMoto = 0
                decgMotoUchi = 0

                ' Thirteen items per sheet, matching the divide-by-13 in the sheet-copy routine,
                ' and filling rows 15 to 27.
                For iRowOfs = 0 To 12
                    ' Example: the second sheet (iSheetNo = 1) at offset 0 reads item r13.
                    iLoop = iRowOfs + iSheetNo * 13

                    s = "r" & iLoop & "c4"
                    sVal = getItemData(szfname, s)
                    ' An item is written only when its c4 flag is "-1". Otherwise its row is left
                    ' blank, but i still advances, so each item keeps a fixed row.
                    If sVal = "-1" Then

                        s = "r" & iLoop & "c5"
                        sVal = getItemData(szfname, s)
                        If sVal.Length > 0 Then
                            ' "<br>" in the item text becomes CRLF so that the cell shows several
                            ' lines.
                            osht.Cells(i, "A") = sVal.Replace("<br>", vbCrLf)
                        End If

                        ' The c7 value stays in szSeko because the amount and inner-amount steps
                        ' compare it with 元請 to build the prime-contract totals.
                        s = "r" & iLoop & "c7"
                        szSeko = getItemData(szfname, s)
                        If s.Length > 0 Then
                            osht.Cells(i, "B") = szSeko
                            osht.range("B" & i).HorizontalAlignment = xlCenter
                        End If


                        s = "r" & iLoop & "c9"
                        sVal = getItemData(szfname, s)
                        ' A c9 flag of "-1" marks the row as JV.
                        If StrComp(sVal, "-1") = 0 Then
                            osht.Cells(i, "C") = "JV"
                            osht.range("C" & i).HorizontalAlignment = xlCenter
                        End If

                        s = "r" & iLoop & "c12"
                        sVal = getItemData(szfname, s)
                        If sVal.Length > 0 Then
                            osht.Cells(i, "D") = sVal.Replace("<br>", vbCrLf)
                        End If

                        s = "r" & iLoop & "c14"
                        sVal = getItemData(szfname, s)
                        If sVal.Length > 0 Then
                            osht.Cells(i, "E") = sVal.Replace("<br>", vbCrLf)
                            osht.range("E" & i).HorizontalAlignment = xlCenter
                        End If

                        s = "r" & iLoop & "c16"
                        sVal = getItemData(szfname, s)
                        If sVal.Length > 0 Then
                            osht.Cells(i, "F") = sVal.Replace("<br>", vbCrLf)
                            osht.range("F" & i).HorizontalAlignment = xlCenter
                        End If

                        s = "r" & iLoop & "c18"
                        sVal = getItemData(szfname, s)
                        ' The c18 and c19 flags of "-1" each put a check mark in G or H.
                        If StrComp(sVal, "-1") = 0 Then
                            osht.Cells(i, "G") = "レ"
                            osht.range("G" & i).HorizontalAlignment = xlCenter
                        End If

                        s = "r" & iLoop & "c19"
                        sVal = getItemData(szfname, s)
                        If StrComp(sVal, "-1") = 0 Then
                            osht.Cells(i, "H") = "レ"
                            osht.range("H" & i).HorizontalAlignment = xlCenter
                        End If

                        '金額
                        s = "r" & iLoop & "c20"
                        sVal = getItemData(szfname, s)

                        s = "r" & iLoop & "c23"
                        s = getItemData(szfname, s)
                        If sVal.Length > 0 And s.Length > 0 Then
                            osht.Cells(i, "I") = "(" & dispNum(s) & ")" & vbCrLf & dispNum(sVal) & "千円"
                            iDispKensu = iDispKensu + 1     '工事に関わらない一般的な件数
                            decgKingaku = decgKingaku + nz(s)
                            If StrComp(szSeko, "元請") = 0 Then
                                decgMoto = decgMoto + nz(s)
                            End If
                        ElseIf sVal.Length > 0 Then
                            osht.Cells(i, "I") = dispNum(sVal) & "千円"
                            iDispKensu = iDispKensu + 1     '工事に関わらない一般的な件数
                            decgKingaku = decgKingaku + nz(sVal)
                            If StrComp(szSeko, "元請") = 0 Then
                                decgMoto = decgMoto + nz(sVal)
                            End If
                        End If

                        '内数
                        s = "r" & iLoop & "c26"
                        sVal = getItemData(szfname, s)
                        s = getItemData(szfname, "r" & iLoop & "c29")
                        If sVal.Length > 0 And s.Length > 0 Then
                            osht.Cells(i, "J") = "(" & dispNum(s) & ")" & vbCrLf & dispNum(sVal) & "千円"
                            decgUchi = decgUchi + nz(s)
                            If StrComp(szSeko, "元請") = 0 Then
                                decgMotoUchi = decgMotoUchi + nz(s)
                            End If
                        ElseIf sVal.Length > 0 Then
                            osht.Cells(i, "J") = dispNum(sVal) & "千円"
                            decgUchi = decgUchi + nz(sVal)
                            If StrComp(szSeko, "元請") = 0 Then
                                decgMotoUchi = decgMotoUchi + nz(sVal)
                            End If
                        End If

                        '工期　着工年月( 年)
                        s = "r" & iLoop & "c32"
                        sVal = getItemData(szfname, s)
                        szSeko = getItemData(szfname, "r" & iLoop & "c33")
                        If sVal.Length > 0 And szSeko.Length > 0 Then
                            osht.Cells(i, "K") = sVal & "年" & szSeko & "月"
                        End If

                        '工期　完成年月( 年)
                        s = "r" & iLoop & "c35"
                        sVal = getItemData(szfname, s)
                        szSeko = getItemData(szfname, "r" & iLoop & "c36")
                        If sVal.Length > 0 And szSeko.Length > 0 Then
                            osht.Cells(i, "L") = sVal & "年" & szSeko & "月"
                        End If

                    End If

                    ' The row advances for every offset, included or not, so each offset keeps its
                    ' own row.
                    i = i + 1
                Next

                '合計その他の記載
                i = 29  '先頭行位置
                '計：
                osht.Cells(i, "H") = dispNum(iDispKensu) & " 件"
                osht.Cells(i, "I") = dispNum(decgKingaku) & "千円"
                osht.Cells(i, "J") = dispNum(decgUchi) & "千円"
                osht.Cells(i + 1, "K") = dispNum(decgMoto) & "千円"
                osht.Cells(i + 1, "L") = dispNum(decgMotoUchi) & "千円"

                iSheetNo = iSheetNo + 1
                If iSheetNo >= iNumSheet Then
                    Exit Do
                End If
                ' The next sheet is looked up by the name Excel gave the copy.
                szSheet = getSheetName(iSheetNo)
            Loop

            ''総計の値を入れる
            i = 33  'i の行は総計の行
            s = getItemData(szfname, "GokeiKensu")
            osht.Cells(i, "H") = dispNum(s) & " 件"

            s = getItemData(szfname, "GokeiKingaku")
            osht.Cells(i, "I") = dispNum(s) & "千円"

            s = getItemData(szfname, "GokeiKingakuUci")
            If s.Length > 0 Then osht.Cells(i, "J") = dispNum(s) & "千円"

            s = getItemData(szfname, "GokeiKingakuMoto")
            If s.Length > 0 Then osht.Cells(i + 1, "K") = dispNum(s) & "千円"

            s = getItemData(szfname, "GokeiKingakuMotoUci")
            If s.Length > 0 Then osht.Cells(i + 1, "L") = dispNum(s) & "千円"

            osht = Nothing

            ' objSheet is the last sheet filled, so that sheet is the one shown when Excel becomes
            ' visible.
            If bVisible Then
                objSheet.activate
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            QuitExcel(objExcel)
        End Try
    End Sub

    ''' <summary>
    ''' Draws an oval over J12. It starts one sixth of the cell width in from the left, spans 0.7 of
    ''' the width and covers the full height. With Option Strict Off the point values are rounded
    ''' into Integers, so a 60-point cell gives x1 = Left + 10 and iWidth = 42.
    ''' </summary>
    Private Sub AddCriclePC(ByRef sheet As Object)

        Dim szCell As String = "J12"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6   '5だと微妙にずれて表示される。6ぐらいがちょうど良い
            iWidth = .Range(szCell).Width * 0.7
            y1 = .Range(szCell).Top
            iHeight = .Range(szCell).Height
        End With

        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Same geometry as the J12 oval, placed on J13.
    ''' </summary>
    Private Sub AddShape法面処理(ByRef sheet As Object)
        Dim szCell As String = "J13"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6   '5だと微妙にずれて表示される。6ぐらいがちょうど良い
            iWidth = .Range(szCell).Width * 0.7
            y1 = .Range(szCell).Top
            iHeight = .Range(szCell).Height
        End With

        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Same geometry again, placed on J14.
    ''' </summary>
    Private Sub AddShape鋼橋上部(ByRef sheet As Object)
        Dim szCell As String = "J14"
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            x1 = .Range(szCell).Left + .Range(szCell).Width / 6   '5だと微妙にずれて表示される。6ぐらいがちょうど良い
            iWidth = .Range(szCell).Width * 0.7
            y1 = .Range(szCell).Top
            iHeight = .Range(szCell).Height
        End With

        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Oval over the left half of G8, which holds the tax-excluded label.
    ''' </summary>
    Private Sub AddCricle税抜(ByRef sheet As Object)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            x1 = .Range("G8").Left
            iWidth = .Range("G8").Width / 2
            y1 = .Range("G8").Top
            iHeight = .Range("G8").Height
        End With

        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Oval over the middle half of F8, which holds the tax-included label. It starts a quarter of
    ''' the width in and is half the width wide.
    ''' </summary>
    Private Sub AddCricle税込(ByRef sheet As Object)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        With sheet
            x1 = .Range("F8").Left + .Range("F8").Width / 4
            iWidth = .Range("F8").Width / 2
            y1 = .Range("F8").Top
            iHeight = .Range("F8").Height
        End With

        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub

    ''' <summary>
    ''' Draws only when bgPrintImage is set. The oval has a black outline and a fully transparent
    ''' fill, so the text shows through. Str puts a leading space before a positive number and Trim
    ''' strips it, so a counter of 3 names the shape KCSHAPE4. The counter is then bumped, which
    ''' keeps names distinct across calls.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        If bgPrintImage Then
            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight) '中抜きの円
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Fill.Transparency = 1
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell across iColNum cells of row iRow1, stepping iColStep
    ''' columns through GetSzCol. If iRow2 is nonzero, characters iColNum+1 to 2*iColNum go to row
    ''' iRow2. Cells past the end of the string are cleared. For "ABCDE" with iColNum 3, the upper
    ''' row gets A, B, C and the lower row gets D, E and an empty cell.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long
        Dim szChar As String = ""
        Dim szPos As String = ""
        With sheet
            '上段の文字
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szChar = Mid(szStr, i, 1)
                Else
                    szChar = ""
                End If
                szPos = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szPos).Value = szChar
            Next i

            '下段の文字
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szChar = Mid(szStr, i + iColNum, 1)
                    Else
                        szChar = ""
                    End If
                    szPos = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szPos).Value = szChar
                Next i
            End If
        End With
    End Sub

    '必要なシート数をコピーする
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim iSheetNum As Integer = 0  '必要なシートの数
        Dim szItem As String = ""
        Dim s As String = ""

        '必要なシートの数
        i = 0
        Do While (True)
            szItem = "r" & i & "c1"
            If Not ModExcel.existItemData(szFnameSjis, szItem) Then
                Exit Do
            End If
            i = i + 1
        Loop

        ' Dividing with / gives a Double that is rounded into the Integer. The next line adds one
        ' page only when the rounded value falls short. For a count of 14: 1.08 rounds to 1, and
        ' 13 < 14 gives 2. For 20: 1.54 rounds to 2, and 26 ≥ 20 keeps 2. For 0 the result is 0.
        iSheetNum = i / 13
        If iSheetNum * 13 < i Then iSheetNum = iSheetNum + 1


        '必要なシート数をコピー
        For i = 2 To iSheetNum
            ' Each copy is placed after the sheet just copied, and sheet is then moved to the new
            ' copy. This keeps the copies in page order, named the way getSheetName expects.
            sheet.Copy(after:=sheet)
            s = getSheetName(i - 1)
            Threading.Thread.Sleep(100)
            s = getSheetName(i - 1)
            sheet = objExcel.sheets(s)

        Next i
        ' The page count goes back to the caller through ByRef. The caller uses it to end the fill
        ' loop.
        iNumSheet = iSheetNum
    End Sub

    ''' <summary>
    ''' Page 0 is the template sheet itself. Page n is Excel's default name for a copy, for example
    ''' 2 gives "Sheet1 (3)". Trim turns the number into text.
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = "Sheet1 (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function


End Module
