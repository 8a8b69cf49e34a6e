' Builds the Excel form of completed construction amounts by work type. The entry routine copies a
' source workbook to the output path, opens it in a late-bound Excel instance and passes it to the
' fill routine. The fill routine picks the template sheet name from the bureau and prefecture in
' ModMain, reads every value from tempSjis.txt in the temp folder through ModExcel.getItemData,
' and copies the template so that each sheet holds four work-type rows. It then walks the items
' k0, k1, … in order, writing names, codes and amounts one character per cell, and jumps back to
' Page_Top for each new sheet until an empty item or the 合計 item ends the run. The module field
' szgSheetNameOrg is shared state: it is settled before the copies are made, and getSheetName
' reads it later to find each copy.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module ModKanko
	
	''' <summary>
	''' Name of the template sheet in the workbook, and the base name from which getSheetName builds
	''' the names of its copies. FenvovexKankoExOut resets it on every call, so a value left by an
	''' earlier call never carries over.
	''' </summary>
	Private szgSheetNameOrg As String = "工事種類別（元請）完成工事高"
	
	''' <summary>
	''' Entry point: the form is filled in a copy at szgDstFullPath, so the source workbook at
	''' szgSrcFullPath is never opened or changed.
	''' </summary>
	Public Sub FenvovexKankoExOutMain()
		
		'メイン

		If Not System.IO.File.Exists(ModMain.szgSrcFullPath) Then
			MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
			Exit Sub
		End If
		' An existing output file is deleted only after the user confirms; Cancel or a failed
		' delete leaves it untouched and stops before any copy.
		If System.IO.File.Exists(ModMain.szgDstFullPath) Then
			'すでにファイルがある場合には上書きするか
			If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
				Exit Sub
			End If
			Try
				System.IO.File.Delete(ModMain.szgDstFullPath)
			Catch ex As Exception
				MsgBox("ファイルを削除できませんでした（" & ModMain.szgDstFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
				Exit Sub
			End Try
		End If

		'ファイルコピー 
		System.IO.File.Copy(ModMain.szgSrcFullPath, ModMain.szgDstFullPath)
		
		'エクセルにデータを入力する 
		Try
			' Excel is late-bound through CreateObject and starts hidden; it is shown only at the
			' end of FenvovexKankoExOut, and only when bVisible is True.
			Dim objExcel As Object = CreateObject("Excel.Application")
			objExcel.workbooks.open(ModMain.szgDstFullPath)
			' True tells the fill routine that it owns this Excel instance: it shows it on success
			' and quits it on failure.
			Call FenvovexKankoExOut(objExcel, True)
		Catch ex As Exception
			MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
		End Try
		
	End Sub
	
	''' <summary>
	''' Fills objExcel's active workbook. bVisible controls both the final display and whether Excel
	''' is quit after an error, so a caller passing False keeps control of the instance.
	''' </summary>
	Public Sub FenvovexKankoExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
		
		Dim szgSeibikyoku As Short '整備局（国土交通省）'合併により廃止
		
		' Default name, used whenever no bureau or prefecture case below matches.
		szgSheetNameOrg = "工事種類別（元請）完成工事高"
		' The sheet name depends first on the bureau and then, inside each bureau case, on the
		' prefecture or region name in szgTodo.
		Select Case ModMain.igSeibikyoku
			Case SEIBIKYOKU_KKS '北海道
				szgSheetNameOrg = "別紙一"
			Case SEIBIKYOKU_CHIHO '東北地方
				Select Case ModMain.szgTodo
					Case "中部地方"
						szgSheetNameOrg = "別紙一　工事種別（元請）完成工事高"
				End Select
				
			Case SEIBIKYOKU_TODO '都道府県
				Select Case ModMain.szgTodo
					Case "群馬県"
						szgSheetNameOrg = "様式第二十五号の十四別紙一"
					Case "茨城県", "大阪府"
						szgSheetNameOrg = "様式第二十五号の十一別紙一"
					Case "千葉県", "山口県"
						szgSheetNameOrg = "別紙一"
					Case "岩手県"
						szgSheetNameOrg = "別紙１"
					Case "長野県"
						szgSheetNameOrg = "工事種類別完成工事高"
					Case "三重県"
						szgSheetNameOrg = "第二十五号の十四（別紙１完成工事高）"
					Case "富山県"
						szgSheetNameOrg = "別紙一（工事種類別完成工事高・工事種類別元請完成工事高）"
					Case "山形県", "愛知県", "岐阜県"
						szgSheetNameOrg = "別紙一"
					Case "東京都", "鳥取県"
						szgSheetNameOrg = "20002帳票"
					Case "京都府"
						szgSheetNameOrg = "（別紙一）工事種類別（元請）完成工事高"
					Case "兵庫県"
						szgSheetNameOrg = "工事種類別（元請）完成工事高（別紙１）"
					Case "和歌山県"
						szgSheetNameOrg = "別紙1_工事種類別（元請）完成工事高"
					Case "滋賀県"
						szgSheetNameOrg = "（元請）完成工事高"
					Case "香川県"
						szgSheetNameOrg = "（別紙1）工事種類別（元請）完成工事高"
					Case "愛媛県", "大分県"
						szgSheetNameOrg = "工事種類別（元請）完成工事高（新）"
					Case "福岡県"
						szgSheetNameOrg = "工事種類別（元請）完成工事高　別紙一"
					Case "佐賀県"
						szgSheetNameOrg = "工事種類別完成工事高（別紙一）"
				End Select
				
		End Select
		
		
		' Path of the data file tempSjis.txt in the temp folder; every value below is looked up by
		' key in this file.
		Dim szgFname As String
		szgFname = ModFolder.GetTmpFolder
		ModFolder.AppendBackslash(szgFname)
		szgFname = szgFname & "tempSjis.txt"
		
		' Without the data file nothing is written; when this routine owns Excel (bVisible), Excel
		' is also quit.
		If Not System.IO.File.Exists(szgFname) Then
			'エラー
			MsgBox("ファイルがありません（" & szgFname & "）", MsgBoxStyle.Information, "エクセル出力")
			If bVisible Then Call QuitHiddenExcel(objExcel)
			Exit Sub
		End If
		
		Dim objWs As Object
		objWs = Nothing
		
		Dim szData As String
		szData = ""
		Dim szData1 As String
		szData1 = ""
		
		Dim iDataOffset As Integer
		iDataOffset = 0
		Dim iMei As Integer
		iMei = 0
		Dim iPage As Integer
		iPage = 0
		' iKanko stays 2 unless kankoHeikin is present and does not start with "1"; 3 turns on the
		' averaged previous-year amount and the public-money cells.
		Dim iKanko As Short
		iKanko = 2
		Dim bNendo As Boolean
		bNendo = False
		
		Dim szFname As String
		szFname = ""
		Dim iPageNum As Integer
		iPageNum = 0
		
		Dim igPrintPage As Integer
		igPrintPage = 0
		
		Dim ii As Integer
		Dim jj As Integer
		
		'完成工事平均
		'○平均を求めない
		'　Ａ契約ＶＥ、入札前積算エラー
		'　Ｂ契約ＶＥ、入札前積算エラー、（独自）その他工事
		'■平均を求める
		'　Ｚ契約ＶＥ、独自
		szData = ModExcel.getItemData(szgFname, "kankoHeikin")
		' Only the first character of kankoHeikin is checked. For example, "1" gives 2, while "2"
		' or any other character gives 3.
		If szData.Length > 0 Then
			Select Case szData.Substring(0, 1)
				Case "1"
					iKanko = 2
				Case Else
					iKanko = 3
			End Select
		End If
		
		'年度を使用していない（ＶＥ制度）
		szData = ModExcel.getItemData(szgFname, "p2Nendo")
		' If p2Nendo starts with "0", bNendo is True and the date header is written on every
		' sheet, not only on the first.
		If szData.Length > 0 Then
			Select Case szData.Substring(0, 1)
				Case "0"
					bNendo = True
				Case Else
					bNendo = False
			End Select
		End If
		
		Dim iRowShift As Integer
		iRowShift = 0
		
		Try
			
			'「工事種類別（元請）完成工事高」シートをコピーして使用する
			If Len(szgSheetNameOrg) > 25 Then
				'「工事種類別（元請）完成工事高」を追加するとき名前が長過ぎる場合はリネームする
				objWs = objExcel.sheets(szgSheetNameOrg)
				' Names over 25 characters are renamed to the default name. This leaves room for
				' the " (n)" suffix that getSheetName adds, which must still fit Excel's
				' 31-character limit for sheet names.
				szgSheetNameOrg = "工事種類別（元請）完成工事高"
				objWs.name = szgSheetNameOrg
			End If
			
			' This override comes after the length check, so "別紙1" is used even if a longer name
			' was chosen above.
			Select Case ModMain.szgTodo
				Case "九州地方"
					szgSheetNameOrg = "別紙1"
			End Select
			
			objWs = objExcel.sheets(szgSheetNameOrg)
			
			' Each form has one named oval that is removed before filling; a name that differs by
			' even one character is not matched and the shape stays.
			Select Case ModMain.szgTodo
				Case "山形県"
					objWs.select()
					Call DeleteDaen山形(objWs)
				Case "佐賀県"
					Call DeleteDaen(objWs)
			End Select
			
			Select Case ModMain.szgTodo
				Case "広島県"
					' For 広島県 every row on the form sits one lower, so iRowShift is added to
					' most row numbers below.
					iRowShift = 1
			End Select
			
			'図形を削除する
			Call ModExcel.DeleteAddShape(objWs)
			
			' The template must be fully prepared before this call, because each copy inherits its
			' shapes and its row 84–85 layout. iPageNum comes back as the number of sheets, and
			' objWs is left on the last copy; that is why Page_Top looks the sheet up again.
			Call 必要なシート数をコピー(szgFname, objExcel, objWs, iPageNum)
			
			szFname = szgSheetNameOrg
			iPage = 0
			iMei = 0
			
			' The Japanese calendar makes "yy" give the era year. For example, a date in the fifth
			' year of Reiwa formats as "05".
			Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
			culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
' Loop target for each new sheet. szFname comes from getSheetName(iPage), and the For below starts
' again at jj = 0, so each sheet's rows begin at offset 30.
Page_Top: 
			objWs = objExcel.sheets(szFname)
			objWs.select()
			
			Select Case ModMain.szgTodo
				Case "山形県"
					objWs.select()
			End Select
			
			' Only these prefectures get the sinCorp value, each in its own cell; an empty value
			' leaves the template cell as it is.
			Select Case ModMain.szgTodo
				Case "埼玉県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(12, "DF") = szData
					End If
				Case "岐阜県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(12, "EE") = szData
					End If
				Case "静岡県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(12, "EI") = szData
					End If
				Case "三重県", "滋賀県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(12, "EN") = szData
					End If
				Case "長崎県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(12, "DY") = szData
					End If
				Case "岡山県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(11, "CX") = szData
					End If
				Case "広島県"
					szData = ModExcel.getItemData(szgFname, "sinCorp")
					If szData.Length > 0 Then
						objWs.Cells(11, "DR") = szData
					End If
			End Select
			
			'元請施工高
			If (iPage = 0) Or bNendo Then
				' Each date is converted to era text without spaces and is written only if
				' ModExcel.isYukoDate accepts it. SetStrColYearMonth then splits it into year and
				' month digits.
				szData = ModExcel.getItemData(szgFname, "dtStart")
				'レポート改良（和暦をスペースなしの文字に変換することで年表記の桁数が増えても表示できるようにする）
				szData = ModDateCommon.getWarekiNoSpace(szData)
				If ModExcel.isYukoDate(szData) Then
					Call SetStrColYearMonth(objWs, szData, 18 + iRowShift, "DE", "DO") '年度開始年月
				End If
				
				szData = ModExcel.getItemData(szgFname, "dtEnd")
				szData = ModDateCommon.getWarekiNoSpace(szData)
				If ModExcel.isYukoDate(szData) Then
					Call SetStrColYearMonth(objWs, szData, 18 + iRowShift, "EE", "EO") '年度終了年月
				End If
				
				' Only the first character of kankoHeikin is written to FD, the same character
				' that chose iKanko.
				szData = ModExcel.getItemData(szgFname, "kankoHeikin")
				If szData.Length > 0 Then
					objWs.Cells(18 + iRowShift, "FD") = szData.Substring(0, 1)
				End If
				
				szData = ModExcel.getItemData(szgFname, "dtStartIzen")
				szData = ModDateCommon.getWarekiNoSpace(szData)
				If ModExcel.isYukoDate(szData) Then
					Call SetStrColYearMonth(objWs, szData, 18 + iRowShift, "AA", "AK") '年度終了年月
				End If
				szData = ModExcel.getItemData(szgFname, "dtEndIzen")
				szData = ModDateCommon.getWarekiNoSpace(szData)
				If ModExcel.isYukoDate(szData) Then
					Call SetStrColYearMonth(objWs, szData, 18 + iRowShift, "BA", "BK") '年度終了年月
				End If
				
				szData = ModExcel.getItemData(szgFname, "dtStartPre1")
				szData = ModDateCommon.getWarekiNoSpace(szData)
				szData1 = ModExcel.getItemData(szgFname, "dtEndPre1")
				szData1 = ModDateCommon.getWarekiNoSpace(szData1)
				' Each earlier period is written only when both its start and end are valid; one
				' missing date leaves the whole row blank.
				If ModExcel.isYukoDate(szData) And ModExcel.isYukoDate(szData1) Then
					'和暦を西暦に変換
					Select Case ModMain.szgTodo
						Case "山形県", "宮崎県"
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								iMei = 21
								objWs.Cells(iMei, "BA") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "BI") = dt.ToString("MM", culture)
								dt = CDate(szData1)
								objWs.Cells(iMei, "BT") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "CB") = dt.ToString("MM", culture)
							End If
						Case "愛知県"
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								iMei = 21
								objWs.Cells(iMei, "BA") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "BN") = dt.ToString("MM", culture)
								dt = CDate(szData1)
								objWs.Cells(iMei, "BX") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "CK") = dt.ToString("MM", culture)
							End If
						Case "奈良県"
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								iMei = 21
								objWs.Cells(iMei, "BA") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "BJ") = dt.ToString("MM", culture)
								dt = CDate(szData1)
								objWs.Cells(iMei, "BU") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "CC") = dt.ToString("MM", culture)
							End If
						' Most forms take one text cell such as "05年04月～06年03月" (start～end); the
						' prefectures above have separate year and month cells instead.
						Case Else
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								szData = dt.ToString("yy年MM月", culture)
								dt = CDate(szData1)
								szData1 = dt.ToString("yy年MM月", culture)
								objWs.Cells(21 + iRowShift, "BA") = szData & "～" & szData1
							End If
					End Select
				End If
				
				szData = ModExcel.getItemData(szgFname, "dtStartPre2")
				szData1 = ModExcel.getItemData(szgFname, "dtEndPre2")
				If ModExcel.isYukoDate(szData) And ModExcel.isYukoDate(szData1) Then
					'和暦を西暦に変換
					Select Case ModMain.szgTodo
						Case "山形県", "宮崎県"
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								iMei = 23
								objWs.Cells(iMei, "BA") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "BI") = dt.ToString("MM", culture)
								dt = CDate(szData1)
								objWs.Cells(iMei, "BT") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "CB") = dt.ToString("MM", culture)
							End If
						Case "愛知県"
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								iMei = 23
								objWs.Cells(iMei, "BA") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "BN") = dt.ToString("MM", culture)
								dt = CDate(szData1)
								objWs.Cells(iMei, "BX") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "CK") = dt.ToString("MM", culture)
							End If
						Case "奈良県"
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								iMei = 23
								objWs.Cells(iMei, "BA") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "BJ") = dt.ToString("MM", culture)
								dt = CDate(szData1)
								objWs.Cells(iMei, "BU") = dt.ToString("yy", culture)
								objWs.Cells(iMei, "CC") = dt.ToString("MM", culture)
							End If
						Case Else
							If IsDate(szData) And IsDate(szData1) Then
								Dim dt As Date
								dt = CDate(szData)
								szData = dt.ToString("yy年MM月", culture)
								dt = CDate(szData1)
								szData1 = dt.ToString("yy年MM月", culture)
								objWs.Cells(23 + iRowShift, "BA") = szData & "～" & szData1
							End If
					End Select
				End If
			End If
			
			' Except on the 愛知県 and 関東地方 forms, rows 84–85 are rebuilt as merged cells holding the
			' VE special-case line "（1.有 2.無）". The 有 and 無 labels sit at DG84 and DU84, which are
			' the cells that drawVE circles.
			Select Case ModMain.szgTodo
				Case "愛知県", "関東地方"
				Case Else
					
					objWs.Range("A84:GD85").MergeCells = False
					objWs.Range("A84:CS85").MergeCells = True
					objWs.Range("A84").HorizontalAlignment = xlRight
					objWs.Range("A84").Value = "契約後ＶＥに係る完成工事高の評価の特例"
					
					objWs.Range("CT84:DC85").MergeCells = True
					objWs.Range("CT84").Value = ""
					objWs.Range("DD84:DF85").MergeCells = True
					objWs.Range("DD84").Value = "（"
					objWs.Range("DG84:DK85").MergeCells = True
					objWs.Range("DG84").Value = "1."
					objWs.Range("DL84:DP85").MergeCells = True
					objWs.Range("DL84").Value = "有"
					objWs.Range("DQ84:DT85").MergeCells = True
					objWs.Range("DQ84").Value = ""
					objWs.Range("DU84:DY85").MergeCells = True
					objWs.Range("DU84").Value = "2."
					objWs.Range("DZ84:ED85").MergeCells = True
					objWs.Range("DZ84").Value = "無"
					objWs.Range("EE84:GD85").MergeCells = True
					objWs.Range("EE84").HorizontalAlignment = xlLeft
					objWs.Range("EE84").Value = "）"
			End Select
			
			' VE "1" circles 有 at DG; any other value circles 無. On the 関東地方 form no circle is
			' drawn for 無.
			szData = ModExcel.getItemData(szgFname, "VE")
			Select Case szData
				Case "1"
					Call drawVE(objWs, "DG" & (84 + iRowShift))
				Case Else
					Select Case ModMain.szgTodo
						Case "愛知県"
							Call drawVE(objWs, "DQ84")
						Case "関東地方"
						Case Else
							Call drawVE(objWs, "DU84")
					End Select
			End Select
			
			' jj counts rows within the current sheet; iMei counts items across all sheets and
			' builds the keys "k{iMei}c…". In the simplified (bgKani) data the column numbers
			' differ, for example c2 instead of c0 for the name.
			For jj = 0 To 29
				If ModMain.bgKani Then
					szData = "k" & CStr(iMei) & "c2"
				Else
					szData = "k" & CStr(iMei) & "c0"
				End If
				szData = ModExcel.getItemData(szgFname, szData)
				' An empty name means there are no more items, so filling stops and Excel is
				' shown.
				If szData.Length > 0 Then
					' Normal rows sit at offsets 30, 40, 50 and 60 by jj; その他 is fixed at 70 and
					' 合計 at 80. Rows are counted from these offsets. For example, item 5 is on the
					' second sheet at jj = 1, which gives offset 40.
					Select Case szData
						Case "その他"
							iDataOffset = 70
						Case "合計"
							iDataOffset = 80
						Case Else
							iDataOffset = 30 + (jj * 10)
					End Select
					' The name and code are written only for normal work types; その他 and 合計 already
					' have their labels on the form.
					If iDataOffset < 70 Then
						szData = getKojimei(szData)
						If szData.Length > 0 Then
							Select Case ModMain.szgTodo
								Case "新潟県"
									objWs.Cells(iDataOffset + 6, "C") = szData
								Case "愛知県"
									objWs.Cells(iDataOffset + 4, "B") = szData
								Case "奈良県"
									objWs.Cells(iDataOffset + 6, "B") = szData
									objWs.Range("B" & CStr(iDataOffset + 6)).WrapText = True
									objWs.Cells(iDataOffset + 6, "B").ShrinkToFit = True
								Case Else
									' Names over 20 characters get a merged, wrapped three-row
									' block starting at offset+5. Names of 5–20 characters get
									' "工事" appended. Names of 4 characters or fewer get a
									' full-width space before "工事".
									If szData.Length > 20 Then
										Dim lrowx As Long
										lrowx = iDataOffset + 5 + iRowShift
										objWs.Range("B" & CStr(lrowx) & ":U" & CStr(lrowx + 2)).MergeCells = True
										objWs.Range("B" & CStr(lrowx)).HorizontalAlignment = xlCenter
										objWs.Cells(lrowx, "B") = szData & "工事"
										objWs.Range("B" & CStr(lrowx)).WrapText = True
									Else
										If szData.Length > 4 Then
											objWs.Cells(iDataOffset + 7 + iRowShift, "B") = szData & "工事"
										Else
											objWs.Cells(iDataOffset + 7 + iRowShift, "B") = szData & "　工事"
										End If
									End If
									objWs.Cells(iDataOffset + 7 + iRowShift, "B").ShrinkToFit = True
							End Select
							
							' In simplified data the code is looked up from the mapped name;
							' otherwise it is read from the c1 column of the data file.
							If ModMain.bgKani Then
								szData = getKoshuNo(szData)
							Else
								szData = "k" & CStr(iMei) & "c1"
								szData = ModExcel.getItemData(szgFname, szData)
							End If
							
							' The code is padded to three digits and written one digit per cell, 4
							' columns apart starting at K. For example, "10" becomes "010", and an
							' empty code becomes "000".
							szData = szData.PadLeft(3, "0"c)
							Call SetStrCol(objWs, szData, "K", iDataOffset + iRowShift, 0, 3, 4)
						End If
						
					End If
				Else
					GoTo Exit_Prog
				End If
				
				If ModMain.bgKani Then
					szData = "k" & CStr(iMei) & "c10"
				Else
					szData = "k" & CStr(iMei) & "c2"
				End If
				szData = ModExcel.getItemData(szgFname, szData)
				' Amounts lose their commas and are right-aligned in 10 characters, so the last
				' digit always lands in the tenth cell. For example, "1,234,567" becomes "
				' 1234567".
				szData = szData.Replace(",", "")
				szData = szData.PadLeft(10, " "c)
				Call SetStrColKingaku(objWs, szData, "X", iDataOffset + iRowShift) '当年度
				
				If ModMain.bgKani Then
					szData = "k" & CStr(iMei) & "c11"
				Else
					szData = "k" & CStr(iMei) & "c3"
				End If
				szData = ModExcel.getItemData(szgFname, szData)
				szData = szData.Replace(",", "")
				szData = szData.PadLeft(10, " "c)
				Call SetStrColKingaku(objWs, szData, "DB", iDataOffset + iRowShift) '翌年度
				
				If ModMain.bgKani Then
					szData = "k" & CStr(iMei) & "c20"
					szData = ModExcel.getItemData(szgFname, szData)
					szData1 = "k" & CStr(iMei) & "c21"
					szData1 = ModExcel.getItemData(szgFname, szData1)
					' When iKanko is 3, the previous-year amount is the truncated average of c20
					' and c21; otherwise it is c21 as read.
					If iKanko = 3 Then
						szData = getHeikinKingaku(szData, szData1)
					Else
						szData = szData1
					End If
				Else
					szData = "k" & CStr(iMei) & "c4"
					szData = ModExcel.getItemData(szgFname, szData)
				End If
				szData = szData.Replace(",", "")
				szData = szData.PadLeft(10, " "c)
				Call SetStrColKingaku(objWs, szData, "BM", iDataOffset + iRowShift) '前年度
				
				If ModMain.bgKani Then
					szData = "k" & CStr(iMei) & "c22"
				Else
					szData = "k" & CStr(iMei) & "c5"
				End If
				szData = ModExcel.getItemData(szgFname, szData)
				szData = szData.Replace(",", "")
				szData = szData.PadLeft(10, " "c)
				Call SetStrColKingaku(objWs, szData, "EQ", iDataOffset + iRowShift) '前々年度
				
				'合計,その他は公費をつけない
				If iDataOffset < 80 Then
					' The public-money (AL, CA at offset+4) and other (offset+6) amounts are
					' filled only when iKanko is 3. Empty values leave their cells as they are.
					If iKanko = 3 Then
						If ModMain.bgKani Then
							szData = "k" & CStr(iMei) & "c9"
						Else
							szData = "k" & CStr(iMei) & "c6"
						End If
						szData = ModExcel.getItemData(szgFname, szData)
						If szData.Length > 0 Then
							szData = ModString.dispNum(szData)
							objWs.Cells(iDataOffset + 4 + iRowShift, "AL") = szData '公費 元請
						End If
						
						If ModMain.bgKani Then
							szData = "k" & CStr(iMei) & "c8"
						Else
							szData = "k" & CStr(iMei) & "c7"
						End If
						szData = ModExcel.getItemData(szgFname, szData)
						If szData.Length > 0 Then
							szData = ModString.dispNum(szData)
							objWs.Cells(iDataOffset + 6 + iRowShift, "AL") = szData '左記以外 元請
						End If
						
						If ModMain.bgKani Then
							szData = "k" & CStr(iMei) & "c21"
						Else
							szData = "k" & CStr(iMei) & "c8"
						End If
						szData = ModExcel.getItemData(szgFname, szData)
						If szData.Length > 0 Then
							szData = ModString.dispNum(szData)
							objWs.Cells(iDataOffset + 4 + iRowShift, "CA") = szData '公費 前年度
						End If
						
						If ModMain.bgKani Then
							szData = "k" & CStr(iMei) & "c20"
						Else
							szData = "k" & CStr(iMei) & "c9"
						End If
						szData = ModExcel.getItemData(szgFname, szData)
						If szData.Length > 0 Then
							szData = ModString.dispNum(szData)
							objWs.Cells(iDataOffset + 6 + iRowShift, "CA") = szData '左記以外 前年度
						End If
					End If
				Else
					' The 合計 row (offset 80) is always the last one written; its amounts are set
					' before this jump.
					GoTo Exit_Prog
				End If
				iMei = iMei + 1
				
				' Each fourth item closes a sheet. If another copy exists, filling moves to it
				' through Page_Top; otherwise the loop goes on with offsets past 60 on the same
				' sheet.
				If iMei Mod 4 = 0 Then
					iPage = iPage + 1
					If iPageNum > iPage Then
						szFname = getSheetName(iPage)
						GoTo Page_Top
					Else
						If iDataOffset = 80 Then
							Exit For
						End If
					End If
				End If
			Next 
			
' Reached at the end of the data; only now, and only with bVisible, is the filled sheet activated
' and Excel shown.
Exit_Prog: 
			If bVisible Then
				objWs.activate()
				objExcel.visible = True
			End If
			
		Catch ex As Exception
			' Any COM or data error ends filling. When this routine owns Excel, the instance is
			' quit so that no hidden Excel process is left.
			MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
			If bVisible Then Call QuitHiddenExcel(objExcel)
		End Try
		
	End Sub
	''' <summary>
	''' DisplayAlerts is turned off so that Quit does not stop at a save prompt; any error during
	''' shutdown is ignored.
	''' </summary>
	Private Sub QuitHiddenExcel(ByRef objExcel As Object)
		Try
			objExcel.DisplayAlerts = False
			objExcel.Quit()
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Deletes each shape on the sheet whose name exactly equals "Oval 10".
	''' </summary>
	Private Sub DeleteDaen山形(ByRef sheet As Object)
		
		Dim objShape As Object
		Dim szShapeName As String
		'Shape名の取得
		szShapeName = "Oval 10"
		
		For Each objShape In sheet.Shapes
			
			If StrComp(objShape.Name, szShapeName) = 0 Then
				
				objShape.Delete()
				
			End If
			
		Next 
		
	End Sub
	''' <summary>
	''' Deletes each shape on the sheet whose name exactly equals "円/楕円 1".
	''' </summary>
	Private Sub DeleteDaen(ByRef sheet As Object)
		
		Dim objShape As Object
		Dim szShapeName As String
		'Shape名の取得
		szShapeName = "円/楕円 1"
		
		For Each objShape In sheet.Shapes
			
			If StrComp(objShape.Name, szShapeName) = 0 Then
				
				objShape.Delete()
				
			End If
			
		Next 
		
	End Sub
	
	''' <summary>
	''' Both values go through ModString.nz before adding; Fix truncates toward zero. For example,
	''' 1001 and 1000 give 2001 / 2 = 1000.5, which becomes "1000".
	''' </summary>
	Private Function getHeikinKingaku(ByVal szTmp As String, ByVal szTmp1 As String) As String
		Dim lTmp As Decimal
		Dim lTmp1 As Decimal
		
		lTmp = ModString.nz(szTmp)
		lTmp1 = ModString.nz(szTmp1)
		
		getHeikinKingaku = CStr(Fix((lTmp + lTmp1) / 2))
	End Function
	
	''' <summary>
	''' Maps a work-type name, as returned by getKojimei, to its three-digit code. The names must
	''' match exactly, including half-width katakana. For example, "とび土工" maps to "とび・土工・ｺﾝｸﾘｰﾄ" and
	''' then to "050".
	''' </summary>
	Private Function getKoshuNo(ByVal koshu As String) As String
		Dim szNo As String
		Select Case koshu
			Case "土木一式"
				szNo = "010"
			Case "ﾌﾟﾚｽﾄﾚｽﾄ ｺﾝｸﾘｰﾄ"
				szNo = "011"
			Case "PC"
				szNo = "011"
			Case "建築一式"
				szNo = "020"
			Case "大工"
				szNo = "030"
			Case "左官"
				szNo = "040"
			Case "とび・土工"
				szNo = "050"
			Case "とび・土工・ｺﾝｸﾘｰﾄ"
				szNo = "050"
			Case "法面処理"
				szNo = "051"
			Case "石"
				szNo = "060"
			Case "屋根"
				szNo = "070"
			Case "電気"
				szNo = "080"
			Case "管"
				szNo = "090"
			Case "ﾀｲﾙ・れんが・ﾌﾞﾛｯｸ", "ﾀｲﾙ・ﾚﾝｶﾞ・ﾌﾞﾛｯｸ"
				szNo = "100"
			Case "鋼構造物"
				szNo = "110"
			Case "鋼橋上物", "鋼橋上部"
				szNo = "111"
			Case "鉄筋"
				szNo = "120"
			Case "ほ装"
				szNo = "130"
			Case "しゅんせつ"
				szNo = "140"
			Case "板金"
				szNo = "150"
			Case "ガラス"
				szNo = "160"
			Case "塗装"
				szNo = "170"
			Case "防水"
				szNo = "180"
			Case "内装仕上"
				szNo = "190"
			Case "機械器具設置"
				szNo = "200"
			Case "熱絶縁"
				szNo = "210"
			Case "電気通信"
				szNo = "220"
			Case "造園"
				szNo = "230"
			Case "さく井"
				szNo = "240"
			Case "建具"
				szNo = "250"
			Case "水道施設"
				szNo = "260"
			Case "消防施設"
				szNo = "270"
			Case "清掃施設"
				szNo = "280"
			Case "解体"
				szNo = "290"
			Case "経過措置"
				szNo = "300"
			Case "とび・土工・ｺﾝｸﾘｰﾄ・解体(経過措置)"
				szNo = "300"
			Case "その他"
				szNo = ""
			' その他 and unknown names return an empty string, which the caller pads to "000".
			Case Else
				szNo = ""
		End Select
		getKoshuNo = szNo
	End Function
	
	''' <summary>
	''' Turns short names from the data into the full names that getKoshuNo and the form use; any
	''' other name is returned unchanged.
	''' </summary>
	Private Function getKojimei(ByVal szKoji As String) As String
		Dim szData As String
		Select Case szKoji
			Case "(PC)"
				szData = "PC"
			Case "とび土工"
				szData = "とび・土工・ｺﾝｸﾘｰﾄ"
			Case "（法面）"
				szData = "法面処理"
			Case "（鋼橋上）", "（鋼橋上部）"
				szData = "鋼橋上部"
			Case "タイル"
				szData = "ﾀｲﾙ・ﾚﾝｶﾞ・ﾌﾞﾛｯｸ"
			Case "経過措置"
				szData = "とび・土工・ｺﾝｸﾘｰﾄ・解体(経過措置)"
			Case Else
				szData = szKoji
		End Select
		getKojimei = szData
		
	End Function
	
	''' <summary>
	''' Draws the circle only when bgPrintImage is set. Each oval is 25×25 points with its top-left
	''' corner at (x1, y1) and gets a unique name from the global shape counter.
	''' </summary>
	Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)
		If ModMain.bgPrintImage Then
			With sheet.Shapes.AddShape(msoShapeOval, x1, y1, 25, 25)
				.Line.ForeColor.RGB = RGB(0, 0, 0) 'excel97版では、colorプロパティ
				.Fill.Transparency = 1
				' Str puts a leading space before positive numbers and Trim removes it. For
				' example, a counter of 0 gives "KCSHAPE1" and then becomes 1.
				.Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1))
				.Line.Visible = True
			End With
			ModMain.igKousinShpNum = ModMain.igKousinShpNum + 1
		End If
	End Sub
	
	''' <summary>
	''' Writes exactly the first 10 characters of szStr into 10 cells of row iRow, 4 columns apart
	''' starting at szCol; blank characters overwrite what was there. Callers pad amounts to 10
	''' characters first.
	''' </summary>
	Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
		Dim jj As Integer
		Dim szChar As String
		jj = 0
		szChar = ""
		Dim vbColText As String
		vbColText = ""
		Dim iColOff As Integer
		iColOff = 0
		
		If szStr.Length <> 0 Then
			With sheet
				
				iColOff = 0
				For jj = 0 To 9
					
					'１文字ずつ
					If szStr.Length >= jj Then
						szChar = szStr.Substring(jj, 1)
					Else
						szChar = ""
					End If
					
					vbColText = ModExcel.GetSzCol(szCol, iColOff)
					
					.cells(iRow, vbColText).Value = szChar
					
					iColOff = iColOff + 4
					
				Next jj
			End With
		End If
		
	End Sub
	
	''' <summary>
	''' Writes two year digits and two month digits of an era date, one per cell, 4 columns apart
	''' starting at szColYear and szColMonth. If there is no 年 or 月, that part is left empty and its
	''' cells are blanked.
	''' </summary>
	Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
		Dim jj As Integer
		Dim szChar As String
		jj = 0
		szChar = ""
		Dim vbColText As String
		vbColText = ""
		Dim szYear As String
		Dim szMonth As String
		szYear = ""
		szMonth = ""
		
		' Text that is already a Date is converted to era text first, so both era strings and
		' ordinary dates can be passed in.
		If ModExcel.isYukoDate(szStr) Then
			If IsDate(szStr) Then
				szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
			End If
			If szStr.Length >= 2 Then
				szStr = Trim(szStr)
				' Era names are removed so that only the number before 年 and the number before 月
				' remain. For example, "令和5年4月" gives year "05" and month "04", each written one
				' character per cell across 2 cells 4 columns apart.
				szStr = szStr.Replace("平成", "")
				szStr = szStr.Replace("令和", "")
				szStr = Trim(szStr)
				jj = InStr(szStr, "年")
				If jj > 0 Then
					szYear = szStr.Substring(0, jj - 1)
					szYear = Trim(szYear)
					szYear = szYear.PadLeft(2, "0"c)
					szStr = szStr.Substring(jj)
				End If
				jj = InStr(szStr, "月")
				If jj > 0 Then
					szMonth = szStr.Substring(0, jj - 1)
					szMonth = szMonth.PadLeft(2, "0"c)
					szStr = szStr.Substring(jj)
				End If
				
				
				Call SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4) '年
				Call SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4) '月
			End If
		End If
	End Sub
	''' <summary>
	''' Like SetStrColYearMonth but also parses 日. It writes year, month and day to the fixed
	''' columns ER, FC and FN of iRow, two characters each.
	''' </summary>
	Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
		Dim jj As Integer
		Dim szChar As String
		jj = 0
		szChar = ""
		Dim vbColText As String
		vbColText = ""
		Dim szYear As String
		Dim szMonth As String
		Dim szDay As String
		szYear = ""
		szMonth = ""
		szDay = ""
		
		If ModExcel.isYukoDate(szStr) Then
			If IsDate(szStr) Then
				szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
			End If
			szStr = Trim(szStr)
			szStr = szStr.Replace("平成", "")
			szStr = szStr.Replace("令和", "")
			szStr = Trim(szStr)
			jj = InStr(szStr, "年")
			If jj > 0 Then
				szYear = szStr.Substring(0, jj - 1)
				szYear = Trim(szYear)
				szYear.PadLeft(2, "0"c)
				szStr = szStr.Substring(jj)
			End If
			jj = InStr(szStr, "月")
			If jj > 0 Then
				szMonth = szStr.Substring(0, jj - 1)
				szMonth.PadLeft(2, "0"c)
				szStr = szStr.Substring(jj)
			End If
			jj = InStr(szStr, "日")
			If jj > 0 Then
				szDay = szStr.Substring(0, jj - 1)
				szDay.PadLeft(2, "0"c)
				szStr = szStr.Substring(jj)
			End If
			
			Call SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4) '年
			Call SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4) '月
			Call SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4) '日
		End If
	End Sub
	
	''' <summary>
	''' Writes szStr one character per cell, starting at szCol and moving iColStep columns for each
	''' character as computed by ModExcel.GetSzCol. Any position past the end of szStr gets an empty
	''' value.
	''' </summary>
	Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
		
		Dim vbColText As String
		
		Dim lCol As Long
		With sheet
			For lCol = 1 To iColNum
				Dim vbCullentText As String
				If Len(szStr) >= lCol Then
					vbCullentText = Mid(szStr, lCol, 1)
				Else
					vbCullentText = ""
				End If
				vbColText = ModExcel.GetSzCol(szCol, (lCol - 1) * iColStep) & Trim(iRow1)
				
				.Range(vbColText).Value = vbCullentText
			Next 
			
			' A nonzero iRow2 takes characters iColNum+1 to 2×iColNum into the same columns on a
			' second row; every call in this module passes 0.
			If iRow2 <> 0 Then
				For lCol = 1 To iColNum
					Dim vbCullentText As String
					If Len(szStr) >= lCol + iColNum Then
						vbCullentText = Mid(szStr, lCol + iColNum, 1)
					Else
						vbCullentText = ""
					End If
					vbColText = ModExcel.GetSzCol(szCol, (lCol - 1) * iColStep) & Trim(iRow2)
					.Range(vbColText).Value = vbCullentText
				Next 
			End If
			
		End With
		
	End Sub
	
	''' <summary>
	''' Places the VE circle at the top-left corner of szRange, using the cell's Left and Top in
	''' points.
	''' </summary>
	Private Sub drawVE(ByRef sheet As Object, ByVal szRange As String)
		Dim x1 As Integer
		Dim y1 As Integer
		
		x1 = 0
		y1 = 0
		
		With sheet
			x1 = .Range(szRange).Left
			y1 = .Range(szRange).Top
		End With
		Call drawCircleExe(sheet, x1, y1)
	End Sub
	
	''' <summary>
	''' Counts the work-type items to get the number of sheets needed, four rows per sheet, and
	''' copies the template that many times minus one.
	''' </summary>
	Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iPageNum As Integer) '山形県など、シートを使い合計の行を最後に持ってくる自治体があるためさげる必要がある
		
		Dim iNum As Integer
		Dim jj As Integer
		Dim szData As String
		szData = ""
		Dim szSheetName As String
		szSheetName = ""
		iPageNum = 0
		
		iNum = 0
		' Only items 0–27 are counted; empty names, その他 and 合計 are skipped because they take no
		' normal row.
		For jj = 0 To 27
			If ModMain.bgKani Then
				szData = "k" & CStr(jj) & "c2"
			Else
				szData = "k" & CStr(jj) & "c0"
			End If
			szData = ModExcel.getItemData(szFnameSjis, szData)
			If szData.Length > 0 Then
				If szData <> "その他" Then
					If szData <> "合計" Then
						iNum = iNum + 1 '空白や、その他、合計の行は比すえんするので
					End If
				End If
			End If
		Next 
		
		' Rounds up to whole sheets. For example, 4 items give Fix(1.75) = 1, 5 items give
		' Fix(2.0) = 2, and 0 items give 0, so no copy is made.
		iPageNum = CInt(Fix(iNum / 4 + 0.75)) 'コピーするシート数
		
		For jj = 2 To iPageNum '１ページ目はすでに作成しているので２ページむけ以降でシートを作る
			
			'テンプレートをコピーする
			'UPGRADE_WARNING: オブジェクト sheet.Copy(after:=sheet) には既定のプロパティが設定されています。詳細については、 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm をクリックしてください。
			sheet.Copy(after:=sheet)
			
			' Excel names a copy of sheet "X" as "X (2)", "X (3)" and so on; getSheetName builds
			' the same name, and the copy is looked up by it after a 100 ms pause.
			szSheetName = getSheetName(jj - 1)
			System.Threading.Thread.Sleep(100)
			szSheetName = getSheetName(jj - 1)
			
			'シートをアクティブにする
			'UPGRADE_WARNING: オブジェクト sheet のセットに失敗しました。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm をクリックしてください。
			sheet = objExcel.sheets(szSheetName)
			
		Next 
		
	End Sub
	''' <summary>
	''' Sheet 0 is the template itself; sheet n is the copy named with suffix n+1. For example, 2
	''' gives "name (3)". The result is correct only while szgSheetNameOrg still holds the name the
	''' copies were made from.
	''' </summary>
	Private Function getSheetName(ByVal iSheetNo As Integer) As String
		Dim szReturn As String
		If iSheetNo = 0 Then
			szReturn = szgSheetNameOrg
		Else
			szReturn = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
		End If
		getSheetName = szReturn
	End Function
	
End Module
