' Produces a construction work history form. It copies an Excel template to the output path, opens
' the copy through late-bound COM automation and fills it from key/value items read from a
' temporary text file. The public entry sends some prefectures to their own routines and handles
' the rest here. The filler first works out how many 13-row pages are needed and clones the
' template sheet that many times. It then walks the pages, writing one project per row with a
' subtotal on each page and final totals on the last page. Oval marks are drawn as shapes through
' one shared helper, which names them from a global counter.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.IO

Module ModKojiKeireki
    ''' <summary>
    ''' These are Excel horizontal alignment enumeration values, declared here because Excel is
    ''' reached only through late binding, so its enumerations are not available by name.
    ''' </summary>
    Const xlCenter = -4108
    Const xlRight = -4152
    Const xlLeft = -4131
    ''' <summary>
    ''' Name of the template sheet; getSheetName derives the name of every cloned page from it.
    ''' </summary>
    Const szgSheetNameOrg = "様式第２号"
    '****************************************************
    '　機能　：　工事経歴書
    '****************************************************
    Public Sub 工事経歴書ExOutMain()
        ' The listed prefectures are handled wholly by their own routines. Each case returns, so
        ' the generic template path below runs only for other values of szgTodo.
        Select Case szgTodo
            Case "北海道"
                Call 工事経歴書北海道ExOutMain()
                Exit Sub
            Case "福島県"
                Call 工事経歴書福島県ExOutMain()
                Exit Sub
            Case "宮城県"
                Call 工事経歴書宮城県ExOutMain()
                Exit Sub
            Case "富山県"
                Call 工事経歴書富山県ExOutMain()
                Exit Sub
            Case "京都府"
                Call 工事経歴書京都府ExOutMain()
                Exit Sub
            Case "兵庫県"
                Call 工事経歴書兵庫県ExOutMain()
                Exit Sub
            Case "愛媛県"
                Call 工事経歴書愛媛県ExOutMain()
                Exit Sub
        End Select
        ' The template is checked before anything touches the destination, so a missing source
        ' leaves an existing output file untouched.
        If (Not File.Exists(szgSrcFullPath)) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' An existing output is deleted only after the user confirms. If the delete fails, for
        ' example while the workbook is open in Excel, the routine stops before copying.
        If (File.Exists(szgDstFullPath)) Then
            If (MsgBox("すでにファイルがあります。上書きしていいですか？", _
               MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel) Then
                Exit Sub
            End If
            Try
                File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If
        ' The copy is what gets opened and edited, so the source template file is not written to
        ' by this routine.
        Call File.Copy(szgSrcFullPath, szgDstFullPath)
        Dim objExcel
        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)                       'ファイルを展開
            Call 工事経歴書ExOut(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' Alerts are turned off before Quit so Excel does not ask to save the half-filled
            ' workbook while the instance closes.
            If (objExcel IsNot Nothing) Then
                objExcel.DisplayAlerts = False
                objExcel.Quit()
                objExcel = Nothing
            End If
            Exit Try
        End Try
    End Sub

    ''' <summary>
    ''' Fills the opened workbook from tempSjis.txt in the temp folder. getItemData reads keys such
    ''' as "r{n}c{col}", where n is the zero-based project index. Excel is made visible only when
    ''' bVisible is true.
    ''' </summary>
    Private Sub 工事経歴書ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjis As String = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"
        ' Without the data file nothing can be filled, so Excel is shut down here. Because
        ' objExcel is ByRef, the caller's reference is cleared too.
        If (Not System.IO.File.Exists(szFnameSjis)) Then
            Call MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            objExcel.DisplayAlerts = False
            objExcel.Quit()
            objExcel = Nothing
            Exit Sub
        End If
        Dim szSheetName As String = szgSheetNameOrg
        ' These prefectures use templates whose form sheet has a different name, so the sheet
        ' looked up below changes with szgTodo.
        Select Case szgTodo
            Case "宮城県"
                szSheetName = "2号"
            Case "兵庫県"
                szSheetName = "第二号"
            Case "愛媛県"
                szSheetName = "様式第二号"
        End Select
        MsgBox("工事経歴書ExOut szgSheetName =" & szSheetName)
        Dim sheet = Nothing                                                   'シート
        Dim szStr As String = ""
        Dim szStrMoto As String = ""
        Dim iRow As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim iSheet As Integer = 0
        Dim iNo As Integer = 0
        Dim szKojiShurui As String = ""
        Dim iKensuUchi As Integer = 0
        Dim dKingakuUchi As Decimal = 0
        Dim dKingakuGoukei As Decimal = 0
        Dim dKingakuMotoUchi As Decimal = 0
        Dim dKingakuMotoGoukei As Decimal = 0
        Try
            ' DeleteAddShape runs on the template sheet before it is cloned, so whatever it
            ' changes is carried into every copy. The page count comes back through iNumSheet.
            sheet = objExcel.sheets(szSheetName)                        'シートＳＥＬ
            Call DeleteAddShape(sheet)
            Call 必要なシート数をコピー(szFnameSjis, objExcel, sheet, iNumSheet)
            '必要なシートをコピー
            Do
                ' VB names are case-insensitive, so Sheet and sheet are the same variable. Each
                ' pass fetches the page named szSheetName, which the end of the loop advances with
                ' getSheetName.
                Sheet = objExcel.sheets(szSheetName)                        'シート
                With sheet
                    ' Project rows on each page start at row 12 and take 13 rows (12 to 24), one
                    ' for each project index on that page.
                    iRow = 12

                    '工種　種別
                    szKojiShurui = getItemData(szFnameSjis, "KojiShurui")
                    If (szKojiShurui.Length > 0) Then
                        .Cells(4, "C") = szKojiShurui
                    End If
                    '消費税
                    szStr = getItemData(szFnameSjis, "tax")
                    If (szStr = "nuki") Then
                        Call AddCricle税抜(Sheet)
                    ElseIf (szStr = "komi") Then
                        Call AddCricle税込(Sheet)
                    End If
                    'デフォルト表示判定
                    szStr = getItemData(szFnameSjis, "dispUchi")
                    ' When dispUchi is "true", the work type picks which cell in column J gets an
                    ' oval: J9, J10 or J11. Any other type gets none.
                    If (StrComp(szStr, "true") = 0) Then
                        Select Case szKojiShurui
                            Case "土木一式"
                                Call AddCriclePC(sheet)
                            Case "とび・土工・ｺﾝｸﾘｰﾄ"
                                Call AddShape法面処理(sheet)
                            Case "鋼構造物"
                                Call AddShape鋼橋上部(sheet)
                            Case Else

                        End Select
                    End If
                    '現場名テキストボックス
                    iKensuUchi = 0
                    dKingakuUchi = 0
                    dKingakuGoukei = 0
                    dKingakuMotoUchi = 0
                    dKingakuMotoGoukei = 0
                    For i = 0 To 12
                        ' Maps the page-local row i to the global project index. On the second
                        ' page (iSheet 1), i 0 gives iNo 13, so the keys become r13c4, r13c5 and
                        ' so on.
                        iNo = i + iSheet * 13
                        '有り無し判定
                        szStr = "r" & iNo & "c4"
                        szStr = getItemData(szFnameSjis, szStr)
                        ' A project is written only when its c4 flag is "-1". Otherwise its row
                        ' stays blank, but iRow still advances, so row i of the page stays tied to
                        ' index iNo.
                        If (szStr = "-1") Then
                            '現場名
                            szStr = "r" & iNo & "c5"
                            szStr = getItemData(szFnameSjis, szStr)
                            If (szStr.Length > 0) Then
                                ' The data marks line breaks as "<br>". They are turned into CRLF
                                ' so the cell shows several lines.
                                .Cells(iRow, "A") = szStr.Replace("<br>", vbCrLf)
                            End If
                            '元請下請
                            szStr = "r" & iNo & "c7"
                            ' The contract type is kept in szStrMoto because the sums below add to
                            ' the prime-contract totals only when it equals "元請".
                            szStrMoto = getItemData(szFnameSjis, szStr)
                            If (szStrMoto.Length > 0) Then
                                .Cells(iRow, "B") = szStrMoto
                                .Range("B" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '建設業免許内
                            szStr = "r" & iNo & "c9"
                            szStr = getItemData(szFnameSjis, szStr)
                            ' Flags in the data use "-1" for true; this one writes "JV" into
                            ' column C.
                            If (StrComp(szStr, "-1") = 0) Then
                                .Cells(iRow, "C") = "JV"
                                .Range("C" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '工事名
                            szStr = "r" & iNo & "c12"
                            szStr = getItemData(szFnameSjis, szStr)
                            If (szStr.Length > 0) Then
                                .Cells(iRow, "D") = szStr.Replace("<br>", vbCrLf)
                            End If
                            '発注者
                            szStr = "r" & iNo & "c14"
                            szStr = getItemData(szFnameSjis, szStr)
                            If (szStr.Length > 0) Then
                                .Cells(iRow, "E") = szStr.Replace("<br>", vbCrLf)
                                .Range("E" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '工事現場住所
                            szStr = "r" & iNo & "c16"
                            szStr = getItemData(szFnameSjis, szStr)
                            If (szStr.Length > 0) Then
                                .Cells(iRow, "F") = szStr.Replace("<br>", vbCrLf)
                                .Range("F" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '明通
                            szStr = "r" & iNo & "c18"
                            szStr = getItemData(szFnameSjis, szStr)
                            If (StrComp(szStr, "-1") = 0) Then
                                .Cells(iRow, "G") = "レ"
                                .Range("G" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '直営
                            szStr = "r" & iNo & "c19"
                            szStr = getItemData(szFnameSjis, szStr)
                            If (StrComp(szStr, "-1") = 0) Then
                                .Cells(iRow, "H") = "レ"
                                .Range("H" & iRow).HorizontalAlignment = xlCenter
                            End If
                            '請負代金
                            Dim szKingakuUchi As String
                            szStr = "r" & iNo & "c20"
                            szStr = getItemData(szFnameSjis, szStr)

                            szKingakuUchi = "r" & iNo & "c23"
                            szKingakuUchi = getItemData(szFnameSjis, szKingakuUchi)
                            ' When both c20 and c23 are present, the cell shows c23 in parentheses
                            ' above c20. For example, c23 "500" and c20 "1200" show "(500)" over
                            ' "1200千円" after dispNum formatting, and the subtotal adds 500, not
                            ' 1200. With only c20, it is shown alone and added. A row without c20
                            ' adds nothing and is not counted.
                            If ((szStr.Length > 0) And (szKingakuUchi.Length > 0)) Then
                                .Cells(iRow, "I") = "(" & dispNum(szKingakuUchi) & ")" & vbCrLf & dispNum(szStr) & "千円"
                                iKensuUchi += 1
                                dKingakuUchi = dKingakuUchi + nz(szKingakuUchi)
                                If (StrComp(szStrMoto, "元請") = 0) Then
                                    dKingakuMotoUchi = dKingakuMotoUchi + nz(szKingakuUchi)
                                End If
                            ElseIf (szStr.Length > 0) Then
                                .Cells(iRow, "I") = dispNum(szStr) & "千円"
                                iKensuUchi += 1
                                dKingakuUchi = dKingakuUchi + nz(szStr)
                                If (StrComp(szStrMoto, "元請") = 0) Then
                                    dKingakuMotoUchi = dKingakuMotoUchi + nz(szStr)
                                End If
                            End If
                            '請負代金合計
                            Dim szKingakuGoukei As String
                            szStr = "r" & iNo & "c26"
                            szStr = getItemData(szFnameSjis, szStr)
                            szKingakuGoukei = "r" & iNo & "c29"
                            szKingakuGoukei = getItemData(szFnameSjis, szKingakuGoukei)
                            ' The total-amount column follows the same rule: c29 is added when
                            ' present together with c26, otherwise c26 is added. This column does
                            ' not change the project count.
                            If ((szStr.Length > 0) And (szKingakuGoukei.Length > 0)) Then
                                .Cells(iRow, "J") = "(" & dispNum(szKingakuGoukei) & ")" & vbCrLf & dispNum(szStr) & "千円"
                                dKingakuGoukei = dKingakuGoukei + nz(szKingakuGoukei)
                                If (StrComp(szStrMoto, "元請") = 0) Then
                                    dKingakuMotoGoukei = dKingakuMotoGoukei + nz(szKingakuGoukei)
                                End If
                            ElseIf (szStr.Length > 0) Then
                                .Cells(iRow, "J") = dispNum(szStr) & "千円"
                                dKingakuGoukei = dKingakuGoukei + nz(szStr)
                                If (StrComp(szStrMoto, "元請") = 0) Then
                                    dKingakuMotoGoukei = dKingakuMotoGoukei + nz(szStr)
                                End If
                            End If
                            '工期自
                            Dim szKikan1 As String
                            szStr = "r" & iNo & "c32"
                            szStr = getItemData(szFnameSjis, szStr)
                            szKikan1 = "r" & iNo & "c33"
                            szKikan1 = getItemData(szFnameSjis, szKikan1)
                            ' Start and end periods are written only when both year and month are
                            ' present, in the form year年month月.
                            If ((szStr.Length > 0) And (szKikan1.Length > 0)) Then
                                .Cells(iRow, "K") = szStr & "年" & szKikan1 & "月"
                            End If
                            '工期至
                            Dim szKikan2 As String
                            szStr = "r" & iNo & "c35"
                            szStr = getItemData(szFnameSjis, szStr)
                            szKikan2 = "r" & iNo & "c36"
                            szKikan2 = getItemData(szFnameSjis, szKikan2)
                            If ((szStr.Length > 0) And (szKikan2.Length > 0)) Then
                                .Cells(iRow, "L") = szStr & "年" & szKikan2 & "月"
                            End If
                        End If
                        iRow += 1
                    Next
                    '小計
                    iRow = 26
                    .Cells(iRow, "H") = dispNum(CStr(iKensuUchi)) & " 件"              '件数
                    .Cells(iRow, "I") = dispNum(CStr(dKingakuUchi)) & "千円"                           '工事内　金額
                    .Cells(iRow, "J") = dispNum(CStr(dKingakuGoukei)) & "千円"                           '工事 合計金額
                    .Cells(iRow + 1, "K") = dispNum(CStr(dKingakuMotoUchi)) & "千円"            '元請 工事内　金額
                    .Cells(iRow + 1, "L") = dispNum(CStr(dKingakuMotoGoukei)) & "千円"              '元請 工事 合計金額
                    ' After the last page the loop exits before the name advances, so sheet still
                    ' refers to the last page when the totals are written. With no data rows,
                    ' iNumSheet is 0, yet the first page is still filled once before the exit.
                    iSheet += 1
                    If (iSheet >= iNumSheet) Then
                        Exit Do
                    End If
                    szSheetName = getSheetName(iSheet)
                End With
            Loop
            ' Grand totals come from precomputed items in the file, not from the page sums. They
            ' are written only on the final page, in rows 30 and 31, and optional ones stay empty
            ' when the item is missing.
            With sheet
                iRow = 30
                szStr = getItemData(szFnameSjis, "GokeiKensu")                       '合計件数
                .Cells(iRow, "H") = dispNum(szStr) & " 件"
                szStr = getItemData(szFnameSjis, "GokeiKingaku")                       '工事合計の　金額
                .Cells(iRow, "I") = dispNum(szStr) & "千円"
                szStr = getItemData(szFnameSjis, "GokeiKingakuUci")                       '（うち）自社施工分　金額
                If (szStr.Length > 0) Then
                    .Cells(iRow, "J") = dispNum(szStr) & "千円"
                End If
                szStr = getItemData(szFnameSjis, "GokeiKingakuMoto")                       '元請　金額
                If (szStr.Length > 0) Then
                    .Cells(iRow + 1, "K") = dispNum(szStr) & "千円"
                End If
                szStr = getItemData(szFnameSjis, "GokeiKingakuMotoUci")                       '元請　（うち）自社施工分　金額
                If (szStr.Length > 0) Then
                    .Cells(iRow + 1, "L") = dispNum(szStr) & "千円"
                End If
            End With
            ' When bVisible is false, the filled workbook stays open in a hidden Excel instance.
            If (bVisible) Then
                Call sheet.activate
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            If (objExcel IsNot Nothing) Then
                objExcel.DisplayAlerts = False
                objExcel.Quit()
                objExcel = Nothing
            End If
        End Try
    End Sub

    '工事経歴書
    Private Sub AddCriclePC(ByRef sheet As Object)
        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        ' The oval starts one sixth of the way into J9 and spans 60 percent of its width at full
        ' cell height. For a 60-point-wide cell it starts 10 points in and is 36 points wide; the
        ' Double results are rounded when assigned to Integer.
        iX1 = sheet.Range("J9").Left + sheet.Range("J9").Width / 6
        iWidth = sheet.Range("J9").Width * 0.6                    'サイズｘ：
        iY1 = sheet.Range("J9").Top                                  'サイズｙ：
        iHeight = sheet.Range("J9").Height                    'サイズｙ：
        Call drawCircleExe(sheet, iX1, iY1, iWidth, iHeight)
    End Sub
    'とび　土工　コンクリートの時
    Private Sub AddShape法面処理(ByRef sheet As Object)
        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        ' Same geometry as the J9 mark, placed one row lower in J10.
        iX1 = sheet.Range("J10").Left + sheet.Range("J10").Width / 6
        iWidth = sheet.Range("J10").Width * 0.6                    'サイズｘ：
        iY1 = sheet.Range("J10").Top                                  'サイズｙ：
        iHeight = sheet.Range("J10").Height                    'サイズｙ：
        Call drawCircleExe(sheet, iX1, iY1, iWidth, iHeight)
    End Sub
    '鋼構造物
    Private Sub AddShape鋼橋上部(ByRef sheet As Object)
        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        ' Same geometry again, in J11.
        iX1 = sheet.Range("J11").Left + sheet.Range("J11").Width / 6
        iWidth = sheet.Range("J11").Width * 0.6                    'サイズｘ：
        iY1 = sheet.Range("J11").Top                                  'サイズｙ：
        iHeight = sheet.Range("J11").Height                    'サイズｙ：
        Call drawCircleExe(sheet, iX1, iY1, iWidth, iHeight)
    End Sub

    '請求書
    Private Sub AddCricle税抜(ByRef sheet As Object)
        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            ' The tax-excluded mark in F5 starts one sixth of the way in and is half the cell
            ' width wide.
            iX1 = .Range("F5").Left + .Range("F5").Width / 6                              'XSTART位置
            iWidth = .Range("F5").Width / 2                                           'サイズｘ：
            iY1 = .Range("F5").Top                                     'サイズｙ：
            iHeight = .Range("F5").Height                    'サイズｙ：
        End With
        Call drawCircleExe(sheet, iX1, iY1, iWidth, iHeight)
    End Sub
    Private Sub AddCricle税込(ByRef sheet As Object)
        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        With sheet
            ' The tax-included mark in E5 starts halfway across, so it covers the right half of
            ' the cell.
            iX1 = .Range("E5").Left + .Range("E5").Width / 2                              'XSTART位置
            iWidth = .Range("E5").Width / 2                                           'サイズｘ：
            iY1 = .Range("E5").Top                                     'サイズｙ：
            iHeight = .Range("E5").Height                    'サイズｙ：
        End With
        Call drawCircleExe(sheet, iX1, iY1, iWidth, iHeight)
    End Sub
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        ' Shapes are drawn only when bgPrintImage is set. Otherwise the callers produce nothing
        ' and the counter does not move.
        If bgPrintImage Then
            ' A fill transparency of 1 leaves only the black outline over
            ' the cell text.
            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)                                     '楕円
                .Line.ForeColor.RGB = RGB(0, 0, 0)                     '黒線
                .Fill.Transparency = 1
                ' Each shape is named KCSHAPE plus the next counter value; a counter of 4 gives
                ' "KCSHAPE5". The global counter is then incremented so the next shape gets a
                ' different name.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    '-----------------------------------------------------------------------------------------
    '文字列を指定列にコピペ
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        ' Spreads a string one character per cell across iColNum cells in row iRow1. Each column
        ' comes from GetSzCol with szCol and the offset (i-1)*iColStep. Characters past iColNum
        ' continue in row iRow2 when it is nonzero. Positions beyond the string get empty text, so
        ' older contents are cleared. For example, "ABCD" with iColNum 3 puts A, B, C in iRow1 and
        ' D plus two blanks in iRow2. Characters past 2*iColNum are not written.
        Dim i As Long
        Dim szText As String
        Dim szRangeNow As String
        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szText = Mid(szStr, CInt(i), 1)
                Else
                    szText = ""
                End If
                szRangeNow = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szRangeNow).Value = szText
            Next
            If (iRow2 <> 0) Then
                For i = 1 To iColNum
                    If Len(szStr) >= (i + iColNum) Then
                        szText = Mid(szStr, CInt(i + iColNum), 1)
                    Else
                        szText = ""
                    End If
                    szRangeNow = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szRangeNow).Value = szText
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Counts consecutive project indices by probing r0c1, r1c1 and so on until one is missing, so
    ''' the first gap ends the count.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim iNum As Integer = 0
        Dim szItem As String = ""
        Dim szSheetName As String = ""
        i = 0
        Do
            szItem = "r" & i & "c1"
            If (existItemData(szFnameSjis, szItem) = False) Then
                Exit Do
            End If
            i += 1
        Loop
        ' Pages are the count divided by 13, rounded up. For 27 rows, CInt(2.08) is 2, and 26 < 27
        ' adds one, giving 3 pages. 26 rows give exactly 2.
        iNum = CInt(i / 13)
        If ((iNum * 13) < i) Then
            iNum += 1
        End If
        '必要なシート数をコピー
        For j = 2 To iNum
            Call sheet.Copy(After:=sheet)
            szSheetName = getSheetName(j - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(j - 1)
            Sheet = objExcel.sheets(szSheetName)
        Next
        ' The page count is returned ByRef; it is 0 when the data has no rows.
        iNumSheet = iNum
    End Sub
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        ' Page 0 is the template itself. Page n gets the base name with n+1 in parentheses, the
        ' form Excel gives copied sheets, so 1 gives "様式第２号 (2)".
        If (iSheetNo = 0) Then
            getSheetName = szgSheetNameOrg
        Else

            getSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function

End Module
