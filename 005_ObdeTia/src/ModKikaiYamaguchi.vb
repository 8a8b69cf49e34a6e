''' <summary>
''' Fills an Excel workbook's construction machinery holdings sheet from key/value items read out of
''' tempSjis.txt in the temp folder, fifteen machines per sheet. FenvovexKikaiExOut山口 first has
''' 必要なシート数をコピー count the records and copy the template sheet until there is one sheet per fifteen.
''' It then walks the sheets in order by the names getSheetName produces, writing each machine's
''' fields into a two-row block. Ownership is marked with a drawn oval whose shape name comes from
''' the shared counter igKousinShpNum, and the SetStrCol helpers split strings into single
''' characters across spaced cells.
''' </summary>
Module ModKikaiYamaguchi

	Private Const szgSheetNameOrg As String = "建設機械保有状況一覧表"



	''' <summary>
	''' Needs the template sheet already present in objExcel's workbook; any error after the file
	''' check, including a sheet name that is not found, is caught and reported with one message
	''' box, and sheets filled so far stay as they are.
	''' </summary>
	Public Sub FenvovexKikaiExOut山口(ByRef objExcel As Object, ByVal bVisible As Boolean)
		Dim szPath As String = ""
		Dim szData As String = ""
		Dim szData2 As String = ""
		Dim iRow As Integer = 0
		Dim iSheetNoBase As Integer = 0
		Dim iKashoMax As Integer = 0
		Dim iNumSheet As Integer = 0
		Dim sheet As Object = Nothing
		Dim szSheetName As String = ""

		szPath = GetTmpFolder()
		AppendBackslash(szPath)
		szPath = szPath & "tempSjis.txt"
		If Not System.IO.File.Exists(szPath) Then
			MsgBox("ファイルがありません（" & szPath & "）", MsgBoxStyle.Information, "エクセル出力")
			Exit Sub
		End If

		Try

			sheet = objExcel.sheets(szgSheetNameOrg)
			' Runs on the template before it is copied, so whatever it changes carries into every
			' copy.
			DeleteAddShape(sheet)

			必要なシート数をコピー(szPath, objExcel, sheet, iNumSheet)

			' Sheet 0 is the template itself; iNumSheet from the copy step bounds the loop below.
			szSheetName = szgSheetNameOrg
			iSheetNoBase = 0

			' The body runs at least once, so the first sheet gets its header even when the file
			' has no records and iNumSheet is 0.
			Do
				sheet = objExcel.sheets(szSheetName)

				'会社名
				szData = getItemData(szPath, "corp")
				If szData.Length > 0 Then
					With sheet
						.Cells(5, "I").Value = "申請者名" & "　　" & szData
					End With
				End If

				'基準日（資料をよんで変更する。）
				szData = getItemData(szPath, "Kimatubi")
				If szData.Length > 0 Then
					With sheet
						.Cells(6, "K").Value = "審査基準日：" & "　" & szData
					End With
				End If

				' Each machine takes two rows, so the 15 records fill rows 10, 12, ... 38; the
				' second row of a block holds lease details.
				iRow = 10
				For i = 0 To 14
					' Global record index: on the second sheet (iSheetNoBase 1) with i = 4 this is
					' 19, so the keys read are k19c1, k19c6 and so on.
					iKashoMax = (iSheetNoBase * 15) + i
					szData = "k" & (iKashoMax) & "c1"
					szData = getItemData(szPath, szData)
					' Empty items are skipped, leaving the template cell as it is rather than
					' blanking it.
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "B").Value = szData 'No
						End With
					End If

					szData = "k" & (iKashoMax) & "c6"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "C").Value = szData '建設機械の種類
						End With
					End If
					szData = "k" & (iKashoMax) & "c7"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "D").Value = szData 'メーカー
						End With
					End If

					szData = "k" & (iKashoMax) & "c8"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "E").Value = szData '型式
						End With
					End If

					szData = "k" & (iKashoMax) & "c9"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "F").Value = szData '通し番号
						End With
					End If

					szData = "k" & (iKashoMax) & "c10"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "G").Value = szData '車両番号
						End With
					End If

					szData = "k" & (iKashoMax) & "c11"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "H").Value = szData
						End With
					End If

					szData = "k" & (iKashoMax) & "c12"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "I").Value = szData
						End With
					End If

					szData = "k" & (iKashoMax) & "c13"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "J").Value = szData
						End With
					End If

					szData = getItemData(szPath, "k" & iKashoMax & "c15")
					' Only 所有 and リース draw a mark; any other value leaves columns K to M of this
					' block untouched.
					Select Case szData
						Case "所有"
							'○付加
							drawCricleShoyu(sheet, "K" & iRow)
							szData = "k" & (iKashoMax) & "c17"
							szData = getItemData(szPath, szData)
							If szData.Length > 0 Then
								With sheet
									.Cells(iRow, "L").Value = szData
								End With
							End If
						Case "リース"
							'○付加
							drawCricleShoyu(sheet, "K" & (iRow + 1))  'リースの場合は相手先名の行に○をつけなけりゃならん！
							szData = "k" & (iKashoMax) & "c17"
							szData = getItemData(szPath, szData)
							If szData.Length > 0 Then
								With sheet
									.Cells(iRow + 1, "L").Value = szData
								End With
							End If

							szData2 = "k" & (iKashoMax) & "c18"
							szData2 = getItemData(szPath, szData2)
							If szData2.Length > 0 Then
								With sheet
									.Cells(iRow + 1, "M").Value = szData2
								End With
							End If
					End Select

					szData = "k" & (iKashoMax) & "c20"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "N").Value = szData
						End With
					End If

					szData = "k" & (iKashoMax) & "c21"
					szData = getItemData(szPath, szData)
					If szData.Length > 0 Then
						With sheet
							.Cells(iRow, "O").Value = szData
						End With
					End If
					iRow = iRow + 2
				Next

				iSheetNoBase = iSheetNoBase + 1
				' Stop after the last sheet made by the copy step; otherwise the next name, such
				' as the one with suffix (2) for base 1, must exist or the sheets lookup throws
				' into the Catch.
				If iSheetNoBase >= iNumSheet Then
					Exit Do
				End If

				szSheetName = getSheetName(iSheetNoBase)
			Loop

			' sheet still refers to the last filled sheet, so that sheet is the one shown.
			If bVisible Then
				sheet.activate()
				objExcel.visible = True
			End If

		Catch ex As Exception
			MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
		End Try

	End Sub

	''' <summary>
	''' Takes the left and top position of a cell address such as K12, converted to Integer, and
	''' draws the mark there.
	''' </summary>
	Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String)
		Dim x1 As Integer = 0
		Dim y1 As Integer = 0

		x1 = sheet.Range(szRange).Left
		y1 = sheet.Range(szRange).Top

		drawCircleExe(sheet, x1, y1)
	End Sub

	Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)
		Dim addOBJ As Object

		' With the global bgPrintImage flag off nothing is drawn and the shape counter does not
		' advance.
		If bgPrintImage = False Then Exit Sub	'帳票出力
		' An oval of 50 by 40 points, placed at the top left of the cell.
		addOBJ = sheet.Shapes.AddShape(msoShapeOval, x1, y1, 50, 40)
		With addOBJ
			.Line.ForeColor.RGB = RGB(0, 0, 0)
			.Fill.Transparency = 1
			' Str puts a leading space before positive numbers, which Trim removes; with the
			' counter at 3 the shape is named KCSHAPE4, and the counter is bumped below so the
			' next name differs.
			.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
			.Line.Visible = True
		End With
		igKousinShpNum = igKousinShpNum + 1

	End Sub

	''' <summary>
	''' Writes the first ten characters of szStr one per cell along row iRow, starting at szCol and
	''' moving 4 columns each time via GetSzCol; positions past the string's end are set empty, but
	''' an empty szStr returns before clearing anything.
	''' </summary>
	Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
		Dim i As Integer = 0
		Dim szData As String = ""
		Dim szCol2 As String = ""
		Dim iColNum As Integer = 0

		If szStr.Length = 0 Then
			Exit Sub
		End If

		With sheet
			iColNum = 0
			For i = 0 To 9
				If szStr.Length > i Then
					szData = szStr.Substring(i, 1)
				Else
					szData = ""
				End If
				szCol2 = GetSzCol(szCol, iColNum)

				.cells(iRow, szCol2).Value = szData

				iColNum = iColNum + 4
			Next
		End With
	End Sub
	''' <summary>
	''' Parses text such as 平成 5年12月: with the era name removed, the part before 年 becomes the year
	''' and the part before 月 the month, each padded to two digits (05, 12), then each is written as
	''' two characters four columns apart. A missing marker leaves that part empty, which blanks its
	''' cells.
	''' </summary>
	Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
		Dim i As Integer = 0
		Dim szYear As String = ""
		Dim szMonth As String = ""

		szStr = Trim(szStr)
		szStr = szStr.Replace("平成", "")
		szStr = Trim(szStr)
		i = InStr(szStr, "年")
		If i > 0 Then
			' InStr is 1-based and Substring 0-based, so Substring(0, i - 1) is the text before
			' the marker and Substring(i) the text after it.
			szYear = szStr.Substring(0, i - 1)
			szYear = Trim(szYear)
			szYear = szYear.PadLeft(2, "0")
			szStr = szStr.Substring(i)
		End If
		i = InStr(szStr, "月")
		If i > 0 Then
			szMonth = szStr.Substring(0, i - 1)
			szMonth = szMonth.PadLeft(2, "0")
			szStr = szStr.Substring(i)
		End If

		SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
		SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)

	End Sub

	''' <summary>
	''' Same parsing as SetStrColYearMonth extended to 日, writing to fixed columns ER, FC and FN;
	''' strings IsDate accepts are first reformatted by getWarekiNoSpace, and both 平成 and 令和 are
	''' stripped so only the year number remains.
	''' </summary>
	Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
		Dim i As Integer = 0
		Dim szYear As String = ""
		Dim szMonth As String = ""
		Dim szDay As String = ""

		If isYukoDate(szStr) = False Then
			Exit Sub
		End If

		If IsDate(szStr) = True Then
			szStr = getWarekiNoSpace(CDate(szStr))
		End If

		szStr = Trim(szStr)
		szStr = szStr.Replace("平成", "")
		szStr = szStr.Replace("令和", "")
		szStr = Trim(szStr)
		i = InStr(szStr, "年")
		If i > 0 Then
			szYear = szStr.Substring(0, i - 1)
			szYear = Trim(szYear)
			szYear = szYear.PadLeft(2, "0")
			szStr = szStr.Substring(i)
		End If
		i = InStr(szStr, "月")
		If i > 0 Then
			szMonth = szStr.Substring(0, i - 1)
			szMonth = szMonth.PadLeft(2, "0")
			szStr = szStr.Substring(i)
		End If
		i = InStr(szStr, "日")
		If i > 0 Then
			szDay = szStr.Substring(0, i - 1)
			szDay = szDay.PadLeft(2, "0")
			szStr = szStr.Substring(i)
		End If

		SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
		SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
		SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)

	End Sub

	''' <summary>
	''' Writes the first iColNum characters of szStr into row iRow1, stepping iColStep columns from
	''' szCol; if iRow2 is nonzero the next iColNum characters go into the same columns on iRow2.
	''' For 12345 with iColNum 2 and step 4, 1 and 2 land at offsets 0 and 4 on iRow1, 3 and 4 on
	''' iRow2, and 5 is dropped.
	''' </summary>
	Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
		Dim i As Long
		Dim szData As String
		Dim szCol2 As String
		With sheet
			For i = 1 To iColNum
				If Len(szStr) >= i Then
					szData = Mid(szStr, i, 1)
				Else
					szData = ""
				End If
				szCol2 = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
				.Range(szCol2).Value = szData
			Next
			If iRow2 <> 0 Then
				For i = 1 To iColNum
					If Len(szStr) >= i + (iColNum) Then
						szData = Mid(szStr, i + iColNum, 1)
					Else
						szData = ""
					End If
					szCol2 = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
					.Range(szCol2).Value = szData
				Next
			End If
		End With
	End Sub

	''' <summary>
	''' Counts records by probing k0c1, k1c1, ... up to the first missing key, so a gap ends the
	''' count, then rounds up to whole sheets of 15 and returns that in iNumSheet.
	''' </summary>
	Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
		Dim i As Integer = 0
		Dim iKashoNo As Integer = 0
		Dim iKashoMax As Integer = 0
		Dim szKey As String = ""
		Dim szSheetName As String = ""

		iKashoNo = 0
		Do
			szKey = "k" & iKashoNo & "c1"
			If existItemData(szFnameSjis, szKey) = False Then
				Exit Do
			End If
			iKashoNo += 1
		Loop

		' The / division is floating and the Integer assignment rounds, so the check below fixes
		' cases that rounded down: 16 gives 1.07, rounded to 1, then bumped to 2; 23 gives 1.53,
		' rounded to 2, already enough.
		iKashoMax = iKashoNo / 15

		If iKashoMax * 15 < iKashoNo Then
			iKashoMax += 1
		End If

		'必要なシート数だけコピー
		For i = 2 To iKashoMax
			' The template counts as sheet 1, so iKashoMax - 1 copies are made, none for 15 or
			' fewer records. Each copy goes after the current sheet and sheet then moves to it,
			' keeping copies in order; the lookup relies on the copy carrying the name
			' getSheetName gives.
			sheet.Copy(after:=sheet)
			szSheetName = getSheetName(i - 1)
			System.Threading.Thread.Sleep(100)
			szSheetName = getSheetName(i - 1)
			sheet = objExcel.sheets(szSheetName)
		Next

		iNumSheet = iKashoMax

	End Sub
	''' <summary>
	''' Index 0 is the template; index n gets the suffix (n+1), so 1 gives 建設機械保有状況一覧表 (2).
	''' </summary>
	Private Function getSheetName(ByVal iSheetNo As Integer) As String
		If iSheetNo = 0 Then
			getSheetName = szgSheetNameOrg
		Else
			getSheetName = "建設機械保有状況一覧表 (" & Trim(iSheetNo + 1) & ")"
		End If
	End Function

End Module
