' Fills an Excel template's review-items sheet with values read by name from "tempSjis.txt" in the
' temp folder. FenvovexEtcExOutMain copies the source workbook to the destination path, opens the
' copy in a late-bound Excel instance, and hands it to FenvovexEtcExOutH27. FenvovexEtcExOut reads
' each item through ModExcel.getItemData and turns answer text into codes with getHokenResult or
' getKansaResult. It writes each code into a single cell, or spreads numbers one character per
' cell through SetStrCol, SetStrColNinzu or SetStrColKingaku. Module-level globals steer it:
' szgTodo picks the sheet, bgKani picks the item key names, bgPrintImage enables the era circles,
' and igKousinShpNum numbers the shapes.
Option Strict Off
Option Explicit On
Module ModEtc
	
	''' <summary>
	''' Runs the whole export: it checks the source, confirms the overwrite, copies the file, opens
	''' the copy in Excel and fills it. Excel stays open only if the fill routine made it visible.
	''' </summary>
	Sub FenvovexEtcExOutMain()
		Dim objExcel As Object
		If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
			Exit Sub
		End If
		' Cancel keeps the existing file untouched. If the delete fails, the routine stops before
		' the copy, so File.Copy never meets an existing destination.
		If System.IO.File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした（" & szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
		End If
		'元ファイルをコピーして出力するエクセルファイルを作る
		System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
		Try 
            ' CreateObject binds late, so no Excel interop reference is needed. If Excel cannot be
            ' created, the error lands in the Catch below.
            objExcel = CreateObject("Excel.Application")
			objExcel.workbooks.open(szgDstFullPath) 
			' Passing True asks the fill routine to show the workbook. A visible instance then
			' belongs to the user and is left running by the Finally block.
			FenvovexEtcExOutH27(objExcel, True)
		Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
			Exit Sub
        Finally
			' The regional routines catch their own errors, so an unfilled workbook shows here as a
			' hidden Excel.
			If objExcel IsNot Nothing Then
				Try
					' Only a hidden instance is closed. DisplayAlerts is turned off so that Quit
					' does not stop on a save prompt for the opened copy.
					If CBool(objExcel.visible) = False Then
						objExcel.DisplayAlerts = False
						objExcel.Quit()
						System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
					End If
				Catch
				End Try
				objExcel = Nothing
			End If
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the first character, so "有り" becomes "有" and maps to "1". Empty input stays empty
    ''' and yields "", which leaves the target cell blank.
    ''' </summary>
    Function getHokenResult(ByVal szTmp As String) As String
        If szTmp.Length > 1 Then
            szTmp = szTmp.Substring(0, 1)
        End If
        Select Case szTmp
            Case "1", "有"
                getHokenResult = "1"
            Case "2", "無"
                getHokenResult = "2"
            Case "3", "適"
                getHokenResult = "3"
            Case Else
                getHokenResult = ""
        End Select
    End Function

    ''' <summary>
    ''' Trims to the first character like getHokenResult. Only "3" maps to code 3 because it has no
    ''' kanji alternative; anything else unmatched gives "".
    ''' </summary>
    Function getJyakunenResult(ByVal szTmp As String) As String
        If szTmp.Length > 1 Then
            szTmp = szTmp.Substring(0, 1)
        End If
        Select Case szTmp
            Case "1", "該"
                getJyakunenResult = "1"
            Case "2", "非"
                getJyakunenResult = "2"
            Case "3"
                getJyakunenResult = "3"
            Case Else
                getJyakunenResult = ""
        End Select
    End Function

    ''' <summary>
    ''' A leading digit 1 to 4 wins first, so "3 自主監査" gives "3". Otherwise the whole text must
    ''' match one of four labels exactly. "自主監査" gives "3", but "自主監査あり" gives "".
    ''' </summary>
    Function getKansaResult(ByVal szTmp As String) As String
        Dim szFirst As String = ""
        If szTmp.Length > 0 Then
            szFirst = szTmp.Substring(0, 1)
        End If
        Select Case szFirst
            Case "1"
                getKansaResult = "1"
            Case "2"
                getKansaResult = "2"
            Case "3"
                getKansaResult = "3"
            Case "4"
                getKansaResult = "4"
            Case Else
                ' A first-character test like getHokenResult's would not work here. "会計監査人設置" and
                ' "会計参与設置" both start with "会", so only a full match tells them apart.
                Select Case szTmp
                    Case "会計監査人設置"
                        getKansaResult = "1"
                    Case "会計参与設置"
                        getKansaResult = "2"
                    Case "自主監査"
                        getKansaResult = "3"
                    Case "監査無し"
                        getKansaResult = "4"
                    Case Else
                        getKansaResult = ""
                End Select

        End Select

    End Function
	''' <summary>
	''' Writes every review item into one sheet. Each item is a read by name followed by a write to
	''' fixed row and column addresses in the template. If the temp file is absent, nothing is
	''' opened or changed.
	''' </summary>
	Sub FenvovexEtcExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
		Dim sheet As Object = Nothing
		Dim szFilePath As String = ModFolder.GetTmpFolder()
		ModFolder.AppendBackslash(szFilePath)
		szFilePath = szFilePath & "tempSjis.txt"
		If System.IO.File.Exists(szFilePath) = False Then
            MsgBox("ファイルがありません（" & szFilePath & "）", MsgBoxStyle.Information, "エクセル出力")
			Exit Sub
		End If
		
		
		Dim szData As String = ""
		Dim szItemData As String = ""
		Dim szItemName As String = ""
		Dim szKoumokuName As String = ""
		
        ' The target sheet name depends on the prefecture in szgTodo. Every other prefecture uses
        ' the default sheet, and a workbook lacking that sheet fails at the next lookup.
        szKoumokuName = "その他の審査項目"
        Select Case szgTodo
            Case "宮城県"
                szKoumokuName = "H27.4改正"
        End Select
		
		Try 
            ' Any exception from here on, including a missing sheet, jumps to the Catch. Cells
            ' already written stay in the workbook, and the sheet is not activated.
            sheet = objExcel.sheets(szKoumokuName)
			' This runs on the sheet before drawShouwaHeisei adds any new ovals below.
			DeleteAddShape(sheet)
			With sheet

                With New System.Globalization.CultureInfo("ja-JP", True)
                    .DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

                End With
                Dim today As Date = Now

                '         厚生年金保険等への加入状況
                If bgKani Then
                    szItemName = "P4_雇用保険"
                Else
                    szItemName = "koyoHoken"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                ' The insurance answers go in column CG, three rows apart (11, 14, 17, 20, 23,
                ' 26), as codes "1", "2", "3" or blank.
                .Cells(11, "CG").Value = getHokenResult(szItemData)
                If bgKani Then
                    szItemName = "P4_健康保険"
                Else
                    szItemName = "kenkoHoken"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(14, "CG").Value = getHokenResult(szItemData)

                If bgKani Then
                    szItemName = "P4_厚生年金"
                Else
                    szItemName = "koseNenkin"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(17, "CG").Value = getHokenResult(szItemData)

                If bgKani Then
                    szItemName = "P4_退職金共済制度"
                Else
                    szItemName = "kentaikyo"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(20, "CG").Value = getHokenResult(szItemData)

                If bgKani Then
                    szItemName = "P4_退職一時金制度"
                Else
                    szItemName = "taishokuichiji"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(23, "CG").Value = getHokenResult(szItemData)

                If bgKani Then
                    szItemName = "P4_法定外労働災害補償制度"
                Else
                    szItemName = "houteigai"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(26, "CG").Value = getHokenResult(szItemData)

                If bgKani Then
                    szItemName = "P4_営業年数"
                Else
                    szItemName = "eigyoNensu"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                ' Commas are removed and the value is right-aligned to three characters. "12"
                ' becomes " 12", and SetStrCol writes one character per cell four columns apart on
                ' row 32. Longer values keep only their first three characters.
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(3, " ")
                SetStrCol(sheet, szItemData, "CG", 32, 0, 3, 4)
                szItemData = ModExcel.getItemData(szFilePath, "hatuKyoka")
                ' The era is marked by a circle, not by text. "平成 5年4月1日" circles CG37 and writes
                ' "5年4月1日" to CL36. A date in another era gets no circle and keeps its prefix in
                ' CL36.
                If ModExcel.isYukoDate(szItemData) Then
                    If szItemData.Length > 2 Then
                        Select Case szItemData.Substring(0, 2)
                            Case "昭和"
                                drawShouwaHeisei(sheet, "CG36")
                                szItemData = szItemData.Replace("昭和", "")
                            Case "平成"
                                drawShouwaHeisei(sheet, "CG37")
                                szItemData = szItemData.Replace("平成", "")
                        End Select
                        szItemData = Trim(szItemData)
                        .Cells(36, "CL").Value = szItemData
                    End If
                End If

                '休業のあった場合にも手入力
                szItemData = ModExcel.getItemData(szFilePath, "kyugyoNen")
                szData = ModExcel.getItemData(szFilePath, "kyugyoTuki")
                If szItemData.Length > 0 Or szData.Length > 0 Then
                    .Cells(36, "DN").Value = szItemData & "　年　" & szData & "　か月"
                End If
                szItemData = ModExcel.getItemData(szFilePath, "kyugyoBiko")
                If szItemData.Length > 0 Then
                    .Cells(36, "EU").Value = szItemData
                End If

                '民事再生法適用の有無
                If bgKani Then
                    szItemName = "P4_民事再生法"
                Else
                    szItemName = "minjiSaisei"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(39, "CG").Value = getHokenResult(szItemData)
                ' The three dates share row 43, in columns CL, DS and EZ. Only the 平成 prefix is
                ' stripped here and no circle is drawn, so other eras are written with their
                ' prefix.
                szItemData = ModExcel.getItemData(szFilePath, "minjiSaisei1")
                If ModExcel.isYukoDate(szItemData) Then
                    If szItemData.Length > 2 Then
                        Select Case szItemData.Substring(0, 2)
                            Case "平成"
                                szItemData = szItemData.Replace("平成", "")
                        End Select
                        szItemData = Trim(szItemData)
                        .Cells(43, "CL").Value = szItemData
                    End If
                End If
                szItemData = ModExcel.getItemData(szFilePath, "minjiSaisei2")
                If ModExcel.isYukoDate(szItemData) Then
                    If szItemData.Length > 2 Then
                        Select Case szItemData.Substring(0, 2)
                            Case "平成"
                                szItemData = szItemData.Replace("平成", "")
                        End Select
                        szItemData = Trim(szItemData)
                        .Cells(43, "DS").Value = szItemData
                    End If
                End If
                szItemData = ModExcel.getItemData(szFilePath, "minjiSaisei3")
                If ModExcel.isYukoDate(szItemData) Then
                    If szItemData.Length > 2 Then
                        Select Case szItemData.Substring(0, 2)
                            Case "平成"
                                szItemData = szItemData.Replace("平成", "")
                        End Select
                        szItemData = Trim(szItemData)
                        .Cells(43, "EZ").Value = szItemData
                    End If
                End If

                '      防災協定
                If bgKani Then
                    szItemName = "P4_防災協定有無"
                Else
                    szItemName = "bosai"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(49, "CG").Value = getHokenResult(szItemData)
                '      営業停止
                If bgKani Then
                    szItemName = "P4_営業停止"
                Else
                    szItemName = "eigyoTeisi"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(55, "CG").Value = getHokenResult(szItemData)
                '      指示処分
                If bgKani Then
                    szItemName = "P4_指示処分"
                Else
                    szItemName = "sijiShobun"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(58, "CG").Value = getHokenResult(szItemData)
                '      監査受審状況
                If bgKani Then
                    szItemName = "P4_監査受審状況"
                Else
                    szItemName = "kansa"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                ' The audit answer uses the four-way getKansaResult mapping instead of
                ' getHokenResult, because it has four codes.
                .Cells(64, "CG").Value = getKansaResult(szItemData)

                '一級
                If bgKani Then
                    szItemName = "P4_一級経理事務士"
                Else
                    szItemName = "konin"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                ' The head count is padded to four characters, for example "7" becomes "   7".
                ' SetStrColNinzu then places one character per cell on row 67.
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(4, " ")
                SetStrColNinzu(sheet, szItemData, "CG", 67)

                '二級
                If bgKani Then
                    szItemName = "P4_二級経理事務士"
                Else
                    szItemName = "nikyu"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(4, " ")
                SetStrColNinzu(sheet, szItemData, "CG", 70)

                '研究開発費
                If bgKani Then
                    szItemName = "P4_研究開発費"
                Else
                    szItemName = "kenkyuHekin"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                szItemData = szItemData.Replace(",", "")
                ' The amount is padded to ten characters for the ten digit cells on row 76. Longer
                ' values keep only their first ten characters.
                szItemData = szItemData.PadLeft(10, " ")
                SetStrColKingaku(sheet, szItemData, "CG", 76)
                ' In bgKani mode, this value and the next one read the same key as the amount
                ' above. Only the other scheme has separate keys for these values.
                If bgKani Then
                    szItemName = "P4_研究開発費"
                Else
                    szItemName = "kenkyuKijyun"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                ' These two values fill row 81 from CH and from DV, ten characters each, with
                ' cells three columns apart.
                SetStrCol(sheet, szItemData, "CH", 81, 0, 10, 3)
                If bgKani Then
                    szItemName = "P4_研究開発費"
                Else
                    szItemName = "kenkyuPre"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrCol(sheet, szItemData, "DV", 81, 0, 10, 3)

                '機械台数
                If bgKani Then
                    szItemName = "P4_建設機械台数"
                Else
                    szItemName = "kikai"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(3, " ")
                SetStrCol(sheet, szItemData, "CG", 88, 0, 3, 4)

                '取り組み状況
                If bgKani Then
                    szItemName = "P4_ISO9001"
                Else
                    szItemName = "iso9001"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(94, "CG").Value = getHokenResult(szItemData)
                If bgKani Then
                    szItemName = "P4_ISO14001"
                Else
                szItemName = "iso14001"
                End If
                szItemData = ModExcel.getItemData(szFilePath, szItemName)
                .Cells(97, "CG").Value = getHokenResult(szItemData)

            End With

            ' The sheet is shown only on request. Otherwise Excel stays hidden, and
            ' FenvovexEtcExOutMain's Finally quits it.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' The same message covers every failure in this routine, not only a missing Excel
            ' installation.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Writes four characters into cells at column offsets 0, 5, 9 and 13 from szCol. The wider
    ''' first gap follows the template's layout. An empty string writes nothing, while the padded
    ''' four-character input from callers fills every cell.
    ''' </summary>
    Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer
        Dim szOut As String = ""
        Dim szR As String = ""
        Dim iszCol As Integer
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iszCol = 0
            For i = 0 To 3
                If szStr.Length >= i Then
                    szOut = szStr.Substring(i, 1)
                Else
                    szOut = ""
                End If
                szR = ModExcel.GetSzCol(szCol, iszCol)
                .cells(iRow, szR).Value = szOut
                .Cells(iRow, szR).font.size = 11
                If i = 0 Then
                    iszCol = iszCol + 5
                Else
                    iszCol = iszCol + 4
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Writes ten characters at column offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39 from szCol.
    ''' The five-column steps after the first, fourth and seventh digit match the template's wider
    ''' gaps. The input is expected to be padded to at least ten characters.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer
        Dim szOut As String = ""
        Dim szR As String = ""
        Dim iszCol As Integer
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iszCol = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    szOut = szStr.Substring(i, 1)
                Else
                    szOut = ""
                End If
                szR = ModExcel.GetSzCol(szCol, iszCol)
                .cells(iRow, szR).Value = szOut
                ' This clears any underline the template cell had.
                .cells(iRow, szR).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szR).font.size = 11
                ' For example, at i = 3 the offset is 13 and becomes 18 for the next digit.
                Select Case i
                    Case 0, 3, 6
                        iszCol = iszCol + 5
                    Case Else
                        iszCol = iszCol + 4
                End Select
            Next i
        End With
    End Sub
	
	''' <summary>
	''' Looks up the cell's top-left position in points, converts it to Integer, and draws the
	''' circle there.
	''' </summary>
	Sub drawShouwaHeisei(ByRef sheet As Object, ByVal szRange As String)
		Dim x As Integer
		Dim y As Integer
		x = sheet.Range(szRange).Left
		y = sheet.Range(szRange).Top
		drawCircleExe(sheet, x, y)
	End Sub
	
	''' <summary>
	''' Does nothing unless bgPrintImage is set, so the era choice is then shown only by the text
	''' written nearby.
	''' </summary>
	Private Sub drawCircleExe(ByRef sheet As Object, Optional ByVal x1 As Integer = 0, Optional ByVal y1 As Integer = 0)
		Dim CIRCLE_SIZE_X As Integer = 20
		Dim circle As Object
		Dim CIRCLE_SIZE_Y As Integer = 10
		If bgPrintImage Then
			With sheet
				' The oval is 20 by 10 points, placed at the cell's
				' top-left corner. A fill transparency of 1 keeps the printed era text visible
				' under the ring.
				circle = .Shapes.AddShape(msoShapeOval, x1, y1, CIRCLE_SIZE_X, CIRCLE_SIZE_Y)
				circle.Line.ForeColor.RGB = RGB(0, 0, 0)
				circle.Fill.Transparency = 1
				' Str gives a leading space for positive numbers, which Trim removes. With
				' igKousinShpNum at 0 the name is "KCSHAPE1".
				circle.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
				' 線を見える状態に
				circle.Line.Visible = True
			End With
			' The shared counter is incremented only after a shape is drawn, so each new oval gets
			' the next number.
			igKousinShpNum = igKousinShpNum + 1
		End If
	End Sub
	
    ''' <summary>
    ''' Writes szStr one character per cell along row iRow1, starting at szCol with iColStep columns
    ''' between cells. If iRow2 is not 0, characters iColNum+1 to 2*iColNum go to the same columns
    ''' on iRow2. Missing characters clear their cells.
    ''' </summary>
    Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long
        Dim szOut As String
        Dim az As String
        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szOut = Mid(szStr, i, 1)
                Else
                    szOut = ""
                End If
                ' The offset grows by iColStep per character. With iColStep 4, the cells are 0, 4
                ' and 8 columns right of szCol.
                az = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(az).Value = szOut
                .Range(az).Font.Underline = xlUnderlineStyleNone
                .Range(az).Font.size = 11
            Next i
            ' The second pass reuses the first row's column positions, so the text continues
            ' directly below.
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szOut = Mid(szStr, i + iColNum, 1)
                    Else
                        szOut = ""
                    End If
                    az = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow2))
                    .Range(az).Value = szOut
                    .Range(az).Font.Underline = xlUnderlineStyleNone
                    .Range(az).Font.size = 11
                Next i
            End If
        End With
    End Sub

End Module
