''' <summary>
''' Fills a machinery list workbook, already open in Excel, from a key/value text file in the temp
''' folder. It reads values with getItemData, mostly under keys "k{n}c{m}", where n is the machine
''' index, and writes them into cells. First it clears existing shapes and copies the template sheet
''' once for each block of 15 machines. Then it fills each sheet in turn and draws oval markers for
''' machine type and ownership. Sheets are looked up by the names from getSheetName, so copying must
''' finish before the fill loop starts. Drawing depends on the shared bgPrintImage flag and the
''' igKousinShpNum counter.
''' </summary>
Module ModKikaiAichi
    ''' <summary>
    ''' Name of the template sheet, and also the base of every copied sheet's name.
    ''' </summary>
    Const szgSheetNameOrg As String = "建設機械一覧表"
    Public Sub FenvovexKikaiExOut愛知(ByRef objExcel As Object, bVisible As Boolean)
        Dim szFname As String
        Dim sheet As Object = Nothing
        Dim strDate As String = ""
        Dim exRow As Integer = 0
        Dim iSheetNo As Integer = 0
        Dim instNum As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim szSheetName As String = ""
        Dim itemName As String = ""
        Dim tmpStr As String = ""
        Dim tmpStr2 As String = ""
        ' A Japanese calendar culture makes the "g y" format below print the era name and the year
        ' within that era.
        Dim cal As New System.Globalization.CultureInfo("ja-JP", False)
        cal.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        szFname = GetTmpFolder()
        AppendBackslash(szFname)
        szFname &= "tempSjis.txt"
        ' Without the data file nothing is written and Excel is not touched.
        If System.IO.File.Exists(szFname) = False Then
            MsgBox("ファイルがありません（" & szFname & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        '***********************************************************************
        Try
            ' If the workbook has no sheet with this name, the exception goes to the generic Catch
            ' below.
            sheet = objExcel.sheets(szgSheetNameOrg)

            'シート上の図形(建設機械の種類欄の○,×)をすべて削除
            DeleteAddShape(sheet)
            必要なシート数をコピー(szFname, objExcel, sheet, iSheetNum)
            ' At this point iSheetNum holds the sheet count, and filling starts at the original
            ' template.
            szSheetName = szgSheetNameOrg
            iSheetNo = 0
            ' The loop always runs at least once. With zero machines iSheetNum is 0, so one sheet
            ' gets the header and blank rows, and then iSheetNo 1 >= 0 exits.
            While (True)
                sheet = objExcel.sheets(szSheetName)

                itemName = getItemData(szFname, "adr")
                tmpStr = getItemData(szFname, "corp")
                tmpStr2 = getItemData(szFname, "daiName")
                ' The header block is written only when "corp" has a value, with the three values
                ' joined by CRLF.
                If (tmpStr.Length > 0) Then
                    sheet.Cells(2, "H") = itemName + vbCrLf + tmpStr + vbCrLf + tmpStr2
                End If

                '審査基準日
                strDate = getItemData(szFname, "Kimatubi")
                ' IsDate guards CDate, so an unparsable date just leaves the cell unchanged.
                If (strDate.Length > 0) AndAlso (IsDate(strDate)) Then
                    sheet.Cells(5, "C") = "審査基準日：　" & CDate(strDate).ToString("g y 年 M 月 d 日", cal)
                End If

                ' Each machine takes 6 rows, so the 15 entries start at rows 10, 16, …, 94.
                exRow = 10
                For iIndex As Integer = 0 To 14
                    ' This is the global machine index. For example, on the second sheet (iSheetNo
                    ' 1) with iIndex 3 it is 18, and the number shown is "19".
                    instNum = iSheetNo * 15 + iIndex
                    '番号
                    itemName = "k" & instNum & "c1"
                    itemName = getItemData(szFname, itemName)
                    If (itemName.Length > 0) Then
                        sheet.Cells(exRow, "B") = CStr(instNum + 1)
                        'マーキング欄
                        Select Case (itemName)
                            Case "ショベル系掘削機"
                                AddCricleShurui(sheet, exRow, 0, 0)
                            Case "トラクターショベル"
                                AddCricleShurui(sheet, exRow, 1, 0)
                            Case "ブルドーザー"
                                AddCricleShurui(sheet, exRow, 2, 0)
                            Case "モーターグレーダー"
                                AddCricleShurui(sheet, exRow, 0, 1)
                            Case "移動式クレーン"
                                AddCricleShurui(sheet, exRow, 1, 1)
                            Case "ダンプ車"
                                AddCricleShurui(sheet, exRow, 2, 1)
                            Case "高所作業車"
                                AddCricleShurui(sheet, exRow, 0, 2)
                            Case "締固め用機械"
                                AddCricleShurui(sheet, exRow, 1, 2)
                            Case "解体用機械"
                                AddCricleShurui(sheet, exRow, 2, 2)
                        End Select
                    End If

                    '建設機械の種類
                    itemName = "k" & instNum & "c6"
                    itemName = getItemData(szFname, itemName)
                    If itemName.Length > 0 Then sheet.Cells(exRow, "D") = itemName

                    'メーカー
                    itemName = "k" & instNum & "c7"
                    itemName = getItemData(szFname, itemName)
                    If itemName.Length > 0 Then sheet.Cells(exRow, "E") = itemName

                    '型式
                    itemName = "k" & instNum & "c8"
                    itemName = getItemData(szFname, itemName)
                    If itemName.Length > 0 Then sheet.Cells(exRow, "F") = itemName

                    '規格
                    Dim szKikaku As String
                    itemName = "k" & instNum & "c9"
                    szKikaku = getItemData(szFname, itemName)
                    If szKikaku.Length > 0 Then sheet.Cells(exRow, "G") = szKikaku

                    '自社所有欄
                    Dim szTourokuNo As String
                    Dim szKanriNo As String

                    ' Both numbers are read before the ownership switch because each case uses
                    ' them.
                    itemName = "k" & instNum & "c17"
                    szTourokuNo = getItemData(szFname, itemName)
                    itemName = "k" & instNum & "c18"
                    szKanriNo = getItemData(szFname, itemName)

                    itemName = "k" & instNum & "c15"
                    itemName = getItemData(szFname, itemName)
                    ' "自社所有" marks the entry row and writes only the registration number. "リース"
                    ' marks three rows lower and writes both numbers there. Any other value leaves
                    ' the section blank.
                    Select Case (itemName)
                        Case "自社所有"
                            drawCricleShoyu(sheet, "H" & exRow)

                            If (szTourokuNo.Length > 0) Then
                                sheet.Cells(exRow, "I") = szTourokuNo
                            End If

                        Case "リース"
                            drawCricleShoyu(sheet, "H" & (exRow + 3))

                            If (szTourokuNo.Length > 0) Then
                                sheet.Cells(exRow + 3, "I") = szTourokuNo
                            End If
                            If (szKanriNo.Length > 0) Then
                                sheet.Cells(exRow + 3, "J") = szKanriNo
                            End If
                    End Select

                    '備考
                    itemName = "k" & instNum & "c20"
                    itemName = getItemData(szFname, itemName)
                    If itemName.Length > 0 Then sheet.Cells(exRow, "K") = itemName

                    'Ｂ列の数
                    exRow = exRow + 6
                Next
                iSheetNo += 1
                ' Stops after the last sheet counted by the copy step.
                If (iSheetNo >= iSheetNum) Then
                    Exit While
                End If
                szSheetName = getSheetName(iSheetNo)
            End While

            '表示
            If (bVisible = True) Then
                'エクセルが起動してない場合があるため
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Any failure, including a missing template sheet, ends here with the same message.
            ' Sheets already written stay as they are.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    ''' <summary>
    ''' An oval is a third of the C cell's width and twice its height, with both rounded to Integer.
    ''' For example, a width of 90 and a height of 15 give 30×30, and indexes (2,1) place it at
    ''' Left+60, Top+30.
    ''' </summary>
    Private Sub AddCricleShurui(ByRef sheet As Object, iExRow As Integer, iLeftIndex As Integer, iTopIndex As Integer)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        Dim szRange As String

        szRange = "C" & iExRow
        iWidth = sheet.Range(szRange).Width / 3
        iHeight = sheet.Range(szRange).Height * 2

        x1 = sheet.Range(szRange).Left + (iLeftIndex * iWidth)
        y1 = sheet.Range(szRange).Top + (iTopIndex * iHeight)

        '描画
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub
    Private Sub drawCircleExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, iWidth As Integer, iHeight As Integer)
        ' Shapes are drawn only when the shared bgPrintImage flag is set. Otherwise the markers
        ' are skipped silently.
        If (bgPrintImage = True) Then
            Dim shp As Object
            ' Full fill transparency keeps the cell text visible.
            shp = sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            shp.Line.ForeColor.RGB = RGB(0, 0, 0)
            shp.Fill.Transparency = 1
            ' The name uses counter+1 before the increment, so successive shapes are KCSHAPE1,
            ' KCSHAPE2, and so on, across all calls.
            shp.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            shp.Line.Visible = True
            shp = Nothing
            igKousinShpNum += 1
        End If
    End Sub
    ''' <summary>
    ''' The ownership oval spans the full width of the cell and three row heights starting at the
    ''' given cell.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, szRange As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        x1 = sheet.Range(szRange).Left
        y1 = sheet.Range(szRange).Top
        iWidth = sheet.range(szRange).width
        iHeight = sheet.range(szRange).height * 3

        '描画
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub
    'szCol szCol2に１文字づつcopyする
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        Dim i As Long
        Dim sz As String
        Dim szF As String


        ' Writes one character per cell. Characters 1..iColNum go into row iRow1, in columns
        ' offset from szCol by multiples of iColStep through GetSzCol. If iRow2 is nonzero,
        ' characters iColNum+1..2×iColNum go into that row. Positions past the end of the string
        ' are blanked. For example, "ABCDE" with iColNum 3 gives A,B,C and D,E,"".
        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    sz = Mid(szStr, i, 1)
                Else
                    sz = ""
                End If
                ' Trim turns the row number into text without a leading space, giving an address
                ' such as "D12".
                szF = GetSzCol(szCol, (i - 1) * iColStep) & (Trim(iRow1))

                .Range(szF).Value = sz
            Next
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= (i + iColNum) Then
                        sz = Mid(szStr, i + iColNum, 1)
                    Else
                        sz = ""
                    End If
                    szF = GetSzCol(szCol, (i - 1) * iColStep) & (Trim(iRow2))

                    .Range(szF).Value = sz
                Next
            End If
        End With

    End Sub
    ''' <summary>
    ''' Counts consecutive keys "k0c1", "k1c1", … and stops at the first missing one, so a gap hides
    ''' every later machine from the sheet count.
    ''' </summary>
    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iInstNum As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim i As Integer = 0
        Dim itemName As String = ""
        Dim szSheetName As String = ""
        iSheetNum = 0
        iInstNum = 0
        Do
            itemName = "k" & iInstNum & "c1"
            If (existItemData(szFnameSjis, itemName)) = True Then
                iInstNum += 1
            Else
                Exit Do
            End If
        Loop

        'シートコピー数の計算 
        iSheetNum = CInt(iInstNum / 15)
        If iSheetNum * 15 < iInstNum Then
            iSheetNum += 1
        End If

        'シートのコピー
        For i = 2 To iSheetNum
            ' Each copy goes after the current sheet, which is then switched to the new copy, so
            ' the copies stay in order. Excel's own copy naming must match getSheetName.
            sheet.Copy(after:=sheet)

            szSheetName = getSheetName(i - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(i - 1)
            sheet = objExcel.sheets(szSheetName)
        Next
        ' Returns the sheet count to the caller through ByRef.
        iNumSheet = iSheetNum
    End Sub
    ''' <summary>
    ''' Index 0 gives the template name, and n gives the name plus " (n+1)". For example, 2 gives
    ''' "建設機械一覧表 (3)".
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String
        Dim sheetName As String
        If iSheetNo = 0 Then
            sheetName = szgSheetNameOrg
        Else
            sheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
        Return sheetName
    End Function
End Module
