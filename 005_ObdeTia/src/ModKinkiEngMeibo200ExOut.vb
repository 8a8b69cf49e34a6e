' Builds the Excel roster of technical staff for bodies of 200 or more from a template workbook.
' The main routine copies the source workbook to the destination path, opens the copy through
' late-bound Excel automation and hands it to ExOut. ExOut reads item values by key from
' tempSjis.txt in the temp folder. It first has 必要なシート数をコピー count the items and clone the template
' sheet once for every further 30, then fills 30 rows per sheet. getSheetName must reproduce the
' names Excel gives those clones, and SetStrCol spreads a value one character per cell.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System
Module ModKinkiEngMeibo200ExOut

	''' <summary>
	''' Must match the template's sheet name exactly, trailing half-width space included, because
	''' getSheetName builds every clone name from it.
	''' </summary>
	Dim szgSheetNameOrg As String = "技術職員データ(200名以上) " '半角スペースが必要

	''' <summary>
	''' Stops with a message when the source workbook is missing, when the user cancels overwriting,
	''' or when the old output cannot be deleted; all edits go into the fresh copy, not the source.
	''' </summary>
	Sub KinkiEngMeibo200ExOutMain() '県技術職員名簿（２００名以上の団体）エクセル出力
	    Dim fileExist As Boolean

	    fileExist = System.IO.File.Exists(szgSrcFullPath)
		If fileExist = False Then
			MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		fileExist = System.IO.File.Exists(szgDstFullPath)
	    If fileExist = True Then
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

	    System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

	    Try
	        ' On success the Excel instance is left open for the user; ExOut reports and quits on
	        ' errors inside its own main block, so this Catch mostly sees failures to start Excel
	        ' or open the copy.
	        Dim objExcel As Object = CreateObject("Excel.Application")
	        objExcel.workbooks.open(szgDstFullPath)
	        ExOut(objExcel, True)

	    Catch ex As Exception
	        MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
	    End Try
	End Sub
	
	Private Sub ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
		Dim szFsjis As String

        szFsjis = GetTmpFolder()
		AppendBackslash(szFsjis)
        szFsjis = szFsjis & "tempSjis.txt"
        ' Without the data file nothing can be filled, so Excel is closed with alerts off, which
        ' keeps a save prompt from appearing.
        If System.IO.File.Exists(szFsjis) = False Then '2015/08/17
            MsgBox("ファイルがありません（" & szFsjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Try
                objExcel.DisplayAlerts = False
                objExcel.Quit()
            Catch
            End Try
            Exit Sub
        End If

		Dim szSheetName As String = szgSheetNameOrg
		Dim sheet As Object = Nothing
		Dim szData As String = ""
		Dim iRow As Integer = 0
		Dim iNumSheet As Integer = 0
		Dim iSheetNo As Integer = 0
        Dim iCalcLoop As Integer = 0
        Dim iLoopNum As Integer
        Dim dDate As Date
        ' The Japanese calendar makes the gg and yy specifiers below render the era name and the
        ' year within that era.
        Dim ci As New System.Globalization.CultureInfo("ja-JP", False)

            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
			sheet = objExcel.sheets(szSheetName)
			DeleteAddShape(sheet)

			'必要なシート数をコピー
			必要なシート数をコピー(szFsjis, objExcel, sheet, iNumSheet)

            ' One pass per sheet, with iSheetNo choosing the block of 30 items; the body runs
            ' before the exit test, so the first sheet is processed even when iNumSheet is 0.
            Do
                sheet = objExcel.sheets(szSheetName)

                With sheet
                    .select()
                    ' Rows 9 to 38 are the 30 data rows filled below.
                    .Range("C9:X38").ShrinkToFit = True

                    '共通項目
                    .Cells(3, "V") = ModMain.szgCorp

                    szData = getItemData(szFsjis, "kimatubi")
                    If IsDate(szData) Then
                        dDate = szData
                        szData = dDate.ToString("ggyy年MM月dd日", ci)
                        .Cells(4, "U") = "審査基準日　" & szData
                    End If

                    ' 2015/08/18
                    iRow = 9

                    For iLoopNum = 0 To 29
                        ' Item numbers continue across sheets: on the second sheet (iSheetNo 1),
                        ' row 9 reads item 30 and row 38 reads item 59.
                        iCalcLoop = iLoopNum + iSheetNo * 30
                        szData = "k" & iCalcLoop & "c1"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "C") = szData
                        End If
                        szData = "k" & iCalcLoop & "c2"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "D") = szData
                        End If
                        szData = "k" & iCalcLoop & "c3"
                        szData = getItemData(szFsjis, szData)
                        ' Unlike the other fields, c3 is written even when empty.
                        .Cells(iRow, "E") = szData
                        szData = "k" & iCalcLoop & "c4"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            ' Text format is set before the value so Excel keeps it as written
                            ' instead of converting it to a number.
                            .Cells(iRow, "F").NumberFormatLocal = "@"
                            .Cells(iRow, "F") = szData
                        End If

                        szData = "k" & iCalcLoop & "c5"
                        szData = getItemData(szFsjis, szData)
                        ' c5 goes one character per cell into G and H; c6 below goes into I, J and
                        ' K.
                        Call SetStrCol(sheet, szData, "G", iRow, 0, 2, 1)
                        szData = "k" & iCalcLoop & "c6"
                        szData = getItemData(szFsjis, szData)
                        Call SetStrCol(sheet, szData, "I", iRow, 0, 3, 1)

                        szData = "k" & iCalcLoop & "c7"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            ' Only the first character of c7 is kept.
                            .Cells(iRow, "L") = szData.Substring(0, 1)
                        End If
                        szData = "k" & iCalcLoop & "c8"
                        szData = getItemData(szFsjis, szData)
                        Call SetStrCol(sheet, szData, "M", iRow, 0, 2, 1)
                        szData = "k" & iCalcLoop & "c9"
                        szData = getItemData(szFsjis, szData)
                        Call SetStrCol(sheet, szData, "O", iRow, 0, 3, 1)

                        szData = "k" & iCalcLoop & "c10"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "R") = szData.Substring(0, 1)
                        End If
                        szData = "k" & iCalcLoop & "c11"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "S") = szData
                        End If
                        szData = "k" & iCalcLoop & "c12"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "T") = szData
                        End If
                        szData = "k" & iCalcLoop & "c13"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "U") = szData
                        End If
                        szData = "k" & iCalcLoop & "c14"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "V") = szData
                        End If
                        szData = "k" & iCalcLoop & "c15"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "W") = szData
                        End If
                        szData = "k" & iCalcLoop & "c16"
                        szData = getItemData(szFsjis, szData)
                        If szData.Length > 0 Then
                            .Cells(iRow, "X") = szData
                        End If

                        iRow = iRow + 1
                    Next iLoopNum
                End With

                iSheetNo = iSheetNo + 1
                ' iNumSheet is the total sheet count from 必要なシート数をコピー; later sheets are found by
                ' the name Excel gave each copy.
                If iSheetNo >= iNumSheet Then
                    Exit Do
                End If
                szSheetName = getSheetName(iSheetNo)
            Loop

            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If

		Catch ex As Exception
			MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
			Try
				objExcel.DisplayAlerts = False
				objExcel.Quit()
			Catch
			End Try
		End Try
	End Sub
	
	''' <summary>
	''' Writes the first iColNum characters of szStr into iColNum cells of row iRow1, starting at
	''' szCol and moving iColStep columns each time through GetSzCol; missing characters are written
	''' as empty text, which clears the cell. If iRow2 is nonzero, the next iColNum characters go to
	''' the same columns on that row. Example: "123" with iColNum 2 and iRow2 0 puts 1 in G and 2 in
	''' H and drops 3.
	''' </summary>
	Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, _
						  ByVal iColStep As Long)
		Dim i As Long
		Dim szData As String
		Dim szPos As String
		
		With sheet
			For i = 1 To iColNum
				If Len(szStr) >= i Then
					szData = Mid(szStr, i, 1)
				Else
					szData = ""
				End If
				
				' Trim turns the numeric row into text to build an A1-style address.
				szPos = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
				.Range(szPos).Value = szData
			Next 
			
			If iRow2 <> 0 Then
				For i = 1 To iColNum
					If Len(szStr) >= i + iColNum Then
						szData = Mid(szStr, i + iColNum, 1)
					Else
						szData = ""
					End If
					
					szPos = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
					.Range(szPos).Value = szData
				Next 
			End If
		End With
	End Sub
	
	''' <summary>
	''' Counts items by probing k0c1, k1c1 and so on until a key is absent, so the first gap ends
	''' the count. It clones the sheet once for every 30 items beyond the first 30 and returns the
	''' total sheet count in iNumSheet.
	''' </summary>
	Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, _
									 ByRef iNumSheet As Integer)
		Dim iItemNum As Integer = 0
		Dim i As Integer = 0
		Dim j As Integer = 0
		Dim szData As String = ""
		Dim szSheetName As String = ""
        iItemNum = 0
        Do
            szData = "k" & iItemNum & "c1"
            If existItemData(szFnameSjis, szData) = False Then
                Exit Do
            End If
            iItemNum = iItemNum + 1
        Loop
        ' With Option Strict Off the quotient is rounded, not truncated, and the check below lifts
        ' it to the ceiling. For 75 items, 2.5 rounds to 2 and 60 < 75, giving 3; for 45 items,
        ' 1.5 rounds to 2, which is already enough; 0 items gives 0.
        j = iItemNum / 30
		If j * 30 < iItemNum Then
			j = j + 1
		End If
		
		For i = 2 To j
			' Each copy is placed after the current sheet, which is then replaced by the copy, so
			' clones line up in order after the template.
			sheet.Copy(after:=sheet)
            szSheetName = getSheetName(i - 1)
            Threading.Thread.Sleep(100)
            szSheetName = getSheetName(i - 1)
            sheet = objExcel.sheets(szSheetName)
		Next 

        iNumSheet = j
End Sub

	''' <summary>
	''' Reproduces Excel's naming of copies: index 0 is the template itself, and index n is the base
	''' name plus " (n+1)", so index 2 gives the base name plus " (3)".
	''' </summary>
	Private Function getSheetName(ByVal iSheetNo As Integer) As String
		If iSheetNo = 0 Then
			getSheetName = szgSheetNameOrg
		Else
			getSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
		End If
	End Function

End Module
