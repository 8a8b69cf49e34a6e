' Fills the application sheet of an Excel workbook from key/value items stored in tempSjis.txt in
' the temp folder. The entry sub copies the template workbook, starts Excel through late-bound
' COM, opens the copy and passes it to the fill routine. The fill routine reads each field with
' getItemData and writes it to fixed cells. Boxed fields are split one character per cell by the
' SetStrCol family, and choices are marked with double lines drawn by Add二重線 and drawLineExe. The
' global szgTodo selects the sheet and every per-prefecture layout difference, bgKani switches to
' simplified-mode keys and skips some fields, and drawn lines share the global counter
' igKousinShpNum.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Imports System.IO
Imports Ionic.Zip

Module ModKiboH2811Hokkaido

    ''' <summary>
    ''' Only the copy is opened and filled, never the template itself. Excel is kept open only when
    ''' the fill has made it visible. An early exit or a caught error inside the fill leaves it
    ''' hidden, so it is quit here.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811HokkaidoExOutMain()
        If Not File.Exists(szgSrcFullPath) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The old file has to be deleted first because File.Copy without an overwrite flag throws
        ' when the destination already exists.
        If File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If
        File.Copy(szgSrcFullPath, szgDstFullPath)
        Dim objExcel As Object = Nothing
        Try
            ' Late binding: every Excel member below is resolved at run time, which Option Strict
            ' Off permits.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            FenvovexKeieiKiboH2811HokkaidoExOut(objExcel, True)
            ' The fill is called with True and sets Visible only after all writes succeed. A
            ' missing item file or an error caught inside the fill leaves Visible False, so the
            ' instance is closed here.
            If Not objExcel.Visible Then
                QuitExcel(objExcel)
            End If
        Catch ex As Exception
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Writes every field into the sheet named for szgTodo in the workbook already open in
    ''' objExcel. Any exception raised while writing is reported with a message and swallowed here,
    ''' so the caller never sees it; the only sign is that Excel stays hidden. bVisible True
    ''' activates the sheet and shows Excel once every write has completed.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811HokkaidoExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim szFsrc As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFsrc)
        szFsrc &= "tempSjis.txt"
        ' Nothing is written unless the item file exists; on a missing file the workbook stays
        ' exactly as opened.
        If Not File.Exists(szFsrc) Then
            MsgBox("ファイルがありません（" & szFsrc & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim sheet = Nothing
        Dim szFvalue As String = ""
        Dim iRow As Integer = 0
        Dim exRow As Integer = 0
        Dim szFieldName As String = ""
        Dim iTuchiRow As Integer = 0
        ' This is the default sheet name for prefectures not listed below. A name that is absent
        ' from the workbook makes objExcel.sheets throw, and the catch at the end handles it.
        Dim szSheetName As String = "様式第二十五号の十一"

        Select Case szgTodo
            Case "福島県", "北海道", "兵庫県", "徳島県"
                szSheetName = "経審申請書"
            Case "京都府"
                szSheetName = "経審申請書（H28.11.1から）"
            Case "和歌山県"
                szSheetName = "申請書"
            Case "鳥取県"
                szSheetName = "20001帳票"
        End Select
        Try
            sheet = objExcel.sheets(szSheetName)
            DeleteAddShape(sheet)
            With sheet
                Dim culti As New CultureInfo("ja-JP", True)
                culti.DateTimeFormat.Calendar = New JapaneseCalendar
                Dim dt1 As Date = Now()
                Dim iRowShift As Integer
                Select Case szgTodo
                    Case "神奈川県"
                        Delete打消線神奈川(sheet)
                End Select
                szFvalue = getItemData(szFsrc, "date")
                .Cells(9, "A") = getWareki(szFvalue, 1)

                szFvalue = getItemData(szFsrc, "sinseiKubun")
                ' An empty sinseiKubun skips these lines. Only the first character chooses the
                ' case, so "2…" behaves like "2", and any other leading character draws nothing.
                If szFvalue.Length > 0 Then
                    Select Case szFvalue.Substring(0, 1)
                        Case "1"
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "A12", "CQ12")
                        Case "2"
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "BQ7", "DT7")
                            Add二重線(sheet, "A12", "CQ12")
                            Add二重線(sheet, "A13", "CQ13")
                        Case "3"
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "BQ6", "DT6")
                            ' Add二重線 takes only the right edge from its second range, so
                            ' "A11","CQ10" draws across row 11 and ends at CQ's right edge; row 10
                            ' plays no part.
                            Add二重線(sheet, "A11", "CQ10")
                            Add二重線(sheet, "A12", "CQ12")
                        Case "4"
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "A11", "CQ10")
                        Case "5"
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "BQ7", "DT7")
                            Add二重線(sheet, "A11", "CQ10")
                            Add二重線(sheet, "A13", "CQ13")
                    End Select
                End If
                szFvalue = getItemData(szFsrc, "sinKubun")
                ' Each of the three values leaves exactly one of rows 20, 21 and 22 without lines.
                ' Any other value, including empty, draws none.
                Select Case szFvalue
                    Case "地方整備局長"
                        Add二重線(sheet, "P21", "AI21")
                        Add二重線(sheet, "P22", "AI22")
                    Case "北海道開発局長"
                        Add二重線(sheet, "P20", "AI20")
                        Add二重線(sheet, "P22", "AI22")
                    Case "知事"
                        Add二重線(sheet, "P20", "AI20")
                        Add二重線(sheet, "P21", "AI21")
                End Select
                szFvalue = getItemData(szFsrc, "sinTiji")
                Select Case szgTodo
                    Case "静岡県"
                    Case Else
                        ' ChrW(12288) is the full-width ideographic space. For 静岡県, A22 keeps
                        ' whatever the template holds.
                        .Cells(22, "A") = szFvalue & ChrW(12288) & "知事"
                End Select
                ' For 滋賀県 the agent address and name cells are not touched. For every other
                ' prefecture they are overwritten, even with empty text.
                Select Case szgTodo
                    Case "滋賀県"
                    Case Else
                        szFvalue = getItemData(szFsrc, "dairiAdr")
                        .Cells(17, "DF") = szFvalue
                        szFvalue = getItemData(szFsrc, "dairiName")
                        .Cells(18, "DF") = szFvalue
                End Select
                szFvalue = getItemData(szFsrc, "sinAdr")
                .Cells(20, "DF") = szFvalue
                szFvalue = getItemData(szFsrc, "sinCorp")
                .Cells(21, "DF") = szFvalue
                szFvalue = getItemData(szFsrc, "sinDaiName")
                .Cells(22, "DF") = szFvalue
                .Cells(22, "DF").HorizontalAlignment = xlLeft

                szFvalue = getItemData(szFsrc, "KNOcode0")
                ' Unlike KNOcode1 below, this value is padded unconditionally, so an empty code
                ' still prints "00" in the two boxes at offsets 0 and 4 from BH.
                szFvalue = szFvalue.PadLeft(2, "0")
                SetStrCol(sheet, szFvalue, "BH", 32, 0, 2, 4)
                szFvalue = getItemData(szFsrc, "KNOkubun0")
                ' Only the first two characters decide the case; a value starting with neither
                ' draws no line.
                Select Case getStrLeft(szFvalue, 2)
                    Case "国土"
                        Add二重線(sheet, "BR33", "CG33")
                    Case "知事"
                        Add二重線(sheet, "BR32", "CG32")
                End Select
                szFvalue = getItemData(szFsrc, "KNOtiji0")
                .Cells(33, "BQ") = szFvalue & "知事"
                szFvalue = getItemData(szFsrc, "KNOtoku0")
                Select Case szFvalue
                    Case "般"
                        Add二重線(sheet, "CQ33", "CS33")
                    Case "特"
                        Add二重線(sheet, "CQ32", "CS32")
                End Select
                szFvalue = getItemData(szFsrc, "KNOsen0")
                ' Padding guarantees two characters, so both Substring calls succeed: "7" becomes
                ' "07" and is split into "0" and "7". Outside 愛知県 the sheet must hold shapes named
                ' "Rectangle 1" and "Rectangle 2"; otherwise the call throws into the catch.
                szFvalue = szFvalue.PadLeft(2, "0")
                Select Case szgTodo
                    Case "愛知県"
                        .range("CV32") = szFvalue.Substring(0, 1)
                        .range("CZ32") = szFvalue.Substring(1, 1)
                    Case Else
                        .Shapes("Rectangle 1").TextFrame.Characters.Text = szFvalue.Substring(0, 1)
                        .Shapes("Rectangle 2").TextFrame.Characters.Text = szFvalue.Substring(1, 1)
                End Select
                szFvalue = getItemData(szFsrc, "KNOno0")
                ' The number is right-aligned in six boxes 4 columns apart: "123" becomes "
                ' 123", which blanks the three leftmost boxes.
                szFvalue = szFvalue.PadLeft(6, " ")
                SetStrCol(sheet, szFvalue, "DH", 32, 0, 6, 4)
                szFvalue = getItemData(szFsrc, "KNOdate0")
                SetStrColDate(sheet, szFvalue, "ER", 32)
                ' The era lines are drawn only when IsDate accepts the raw value. The first two
                ' characters of its wareki form pick row 33 or row 32, and any other era draws
                ' nothing.
                If IsDate(szFvalue) = True Then
                    szFvalue = Microsoft.VisualBasic.Left(getWareki(szFvalue, 1), 2)
                    Select Case szFvalue
                        Case "平成"
                            Add二重線(sheet, "EK33", "EQ33")
                        Case "令和"
                            Add二重線(sheet, "EK32", "EQ32")
                    End Select
                End If
                ' In simplified mode the whole second permit block (rows 36–37) is skipped and
                ' keeps the template's content.
                If bgKani Then GoTo Label_KANI_SKIP
                szFvalue = getItemData(szFsrc, "KNOcode1")
                ' Here an empty code leaves the boxes untouched instead of printing "00".
                If szFvalue.Length > 0 Then
                    szFvalue = szFvalue.PadLeft(2, "0")
                    SetStrCol(sheet, szFvalue, "BH", 36, 0, 2, 4)
                End If
                szFvalue = getItemData(szFsrc, "KNOkubun1")
                Select Case getStrLeft(szFvalue, 2)
                    Case "国土"
                        Add二重線(sheet, "BR37", "CG37")
                    Case "知事"
                        Add二重線(sheet, "BR36", "CG36")
                End Select
                szFvalue = getItemData(szFsrc, "KNOtiji1")
                .Cells(37, "BQ") = szFvalue & "知事"
                szFvalue = getItemData(szFsrc, "KNOtoku1")
                Select Case szFvalue
                    Case "般"
                        Add二重線(sheet, "CQ37", "CS37")
                    Case "特"
                        Add二重線(sheet, "CQ36", "CS36")
                End Select
                szFvalue = getItemData(szFsrc, "KNOsen1")
                ' This is guarded like KNOcode1. An empty value leaves the cells or Rectangle 3/4
                ' unchanged, so those shapes are needed only when a value is present.
                If szFvalue.Length > 0 Then
                    szFvalue = szFvalue.PadLeft(2, "0")
                    Select Case szgTodo
                        Case "愛知県"
                            .range("CV36") = szFvalue.Substring(0, 1)
                            .range("CZ36") = szFvalue.Substring(1, 1)
                        Case Else
                            .Shapes("Rectangle 3").TextFrame.Characters.Text = szFvalue.Substring(0, 1)
                            .Shapes("Rectangle 4").TextFrame.Characters.Text = szFvalue.Substring(1, 1)
                    End Select
                End If
                szFvalue = getItemData(szFsrc, "KNOno1")
                szFvalue = szFvalue.PadLeft(6, " ")
                SetStrCol(sheet, szFvalue, "DH", 36, 0, 6, 4)
                szFvalue = getItemData(szFsrc, "KNOdate1")
                SetStrColDate(sheet, szFvalue, "ER", 36)
                If IsDate(szFvalue) = True Then
                    szFvalue = Microsoft.VisualBasic.Left(getWareki(szFvalue, 1), 2)
                    Select Case szFvalue
                        Case "平成"
                            Add二重線(sheet, "EK37", "EQ37")
                        Case "令和"
                            Add二重線(sheet, "EK36", "EQ36")
                    End Select
                End If
Label_KANI_SKIP:
                szFvalue = getItemData(szFsrc, "sinDate")
                ' This variant writes the year, month and day boxes to BA, BL and BW of row 39,
                ' and the era lines below use rows 39 and 40.
                SetStrColDate審査基準日(sheet, szFvalue, 39)
                If IsDate(szFvalue) = True Then
                    szFvalue = Microsoft.VisualBasic.Left(getWareki(szFvalue, 1), 2)
                    Select Case szFvalue
                        Case "平成"
                            Add二重線(sheet, "AT40", "AZ40")
                        Case "令和"
                            Add二重線(sheet, "AT39", "AZ39")
                    End Select
                End If
                szFvalue = getItemData(szFsrc, "sinseiKubun")
                If szFvalue.Length > 0 Then
                    .Cells(42, "AT") = szFvalue.Substring(0, 1)
                End If

                szFvalue = getItemData(szFsrc, "shoriKubun1")
                ' These values are not padded, so a single character fills the left box and blanks
                ' the right one.
                SetStrCol(sheet, szFvalue, "AT", 45, 0, 2, 4)
                szFvalue = getItemData(szFsrc, "shoriKubun2")
                SetStrCol(sheet, szFvalue, "BD", 45, 0, 2, 4)

                szFvalue = getItemData(szFsrc, "hojin")
                If szFvalue.Length > 0 Then
                    .Cells(48, "AT") = szFvalue.Substring(0, 1)
                End If
                szFvalue = getItemData(szFsrc, "sihonkin")
                ' Worked example: "12,345" becomes "12345" and then "     12345". SetStrColKingaku
                ' then writes the five blanks at offsets 0–18 and the digits at offsets 22, 26,
                ' 31, 35 and 39 from BP.
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                SetStrColKingaku(sheet, szFvalue, "BP", 48)
                szFvalue = getItemData(szFsrc, "hojinNo")
                ' The value is not padded, so a number shorter than 13 characters leaves the
                ' trailing boxes blank.
                SetStrCol(sheet, szFvalue, "DT", 48, 0, 13, 4)

                ' When exRow is nonzero, characters after the first 20 continue on that row in the
                ' same columns. When exRow is 0, the excess is dropped.
                iRow = 51
                exRow = 54
                szFvalue = getItemData(szFsrc, "corpKana")
                If bgKani Then
                    szFvalue = 商号フリガナを法人種別を取って取得(szFvalue)
                End If
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 20, 7)

                iRow = 57
                exRow = 60
                szFvalue = getItemData(szFsrc, "corpName")
                If bgKani Then
                    szFvalue = 商号を略称で取得(szFvalue)
                End If
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 20, 7)

                iRow = 63
                exRow = 0
                szFvalue = getItemData(szFsrc, "daiKana")
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 20, 7)

                iRow = 66
                exRow = 0
                szFvalue = getItemData(szFsrc, "daiName")
                ' daiName has only 10 boxes, so characters past the tenth are not written.
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 10, 7)
                iRow = 69
                exRow = 0
                szFvalue = getItemData(szFsrc, "sikucode")
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 5, 4)

                iRow = 72
                exRow = 75
                szFvalue = getItemData(szFsrc, "adr")
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 20, 7)

                iRow = 78
                exRow = 0
                szFvalue = getItemData(szFsrc, "yubin")
                SetStrCol(sheet, szFvalue, "AT", iRow, exRow, 3, 4)
                ' For "123-4567" the first call writes "123" and Mid from position 5 gives "4567",
                ' skipping the separator at position 4.
                szFvalue = Mid(szFvalue, 5)
                SetStrCol(sheet, szFvalue, "BH", iRow, exRow, 4, 4)
                iRow = 78
                exRow = 0
                szFvalue = getItemData(szFsrc, "tel")
                ' The phone number is written exactly as stored, hyphens included, and is cut off
                ' after 13 characters.
                SetStrCol(sheet, szFvalue, "DE", iRow, exRow, 13, 4)
                建設業ExOut(sheet, szFsrc, 0, 83)
                建設業ExOut(sheet, szFsrc, 1, 86)

                ' Every row from 98 onward adds iRowShift, so only Hiroshima's values land 11 rows
                ' lower. All other prefectures use 0.
                iRowShift = 0
                ' 三重県 writes szgCorp but keeps iRowShift 0.
                Select Case szgTodo
                    Case "広島県"
                        .cells(98 + 4, "DG").Value = szgCorp
                        iRowShift = 11
                    Case "三重県"
                        .cells(92, "DH").Value = szgCorp
                End Select
                ' Simplified mode reads different keys into the same cells.
                If bgKani Then
                    szFieldName = "P3_自己資本額"
                Else
                    szFieldName = "jikosihon"
                End If
                szFvalue = getItemData(szFsrc, szFieldName)
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                SetStrColKingaku(sheet, szFvalue, "AT", 98 + iRowShift)

                szFvalue = getItemData(szFsrc, "jikosihonHeikin")
                If szFvalue.Length > 0 Then
                    .cells(98 + iRowShift, "CV").Value = szFvalue.Substring(0, 1)
                End If

                If bgKani Then
                    szFieldName = "P1_自己資本当期"
                Else
                    szFieldName = "jikosihonKijyun"
                End If
                szFvalue = getItemData(szFsrc, szFieldName)
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                ' The current period goes in row 98+iRowShift and the previous period four rows below
                ' it, each as 10 boxes 3 columns apart.
                SetStrCol(sheet, szFvalue, "ER", 98 + iRowShift, 0, 10, 3)
                If bgKani Then
                    szFieldName = "P1_自己資本前期"
                Else
                    szFieldName = "jikosihonPre"
                End If
                szFvalue = getItemData(szFsrc, szFieldName)
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                SetStrCol(sheet, szFvalue, "ER", 98 + 4 + iRowShift, 0, 10, 3)

                If bgKani Then
                    szFieldName = "P3_利益額"
                Else
                    szFieldName = "rieki"
                End If
                szFvalue = getItemData(szFsrc, szFieldName)
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                ' With iRowShift 0 the profit figures land on rows 108, 115 and 119, staff on 126
                ' and the analysis number on 132. For 広島県 each row is 11 lower, for example 119
                ' and 143.
                SetStrColKingaku(sheet, szFvalue, "AT", 108 + iRowShift)

                szFvalue = getItemData(szFsrc, "eigyoRiekiToki")
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                ' On each row, CQ receives the current-period value and ER the previous-period
                ' value.
                SetStrCol(sheet, szFvalue, "CQ", 108 + 7 + iRowShift, 0, 10, 3)
                szFvalue = getItemData(szFsrc, "eigyoRiekiPre")
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                SetStrCol(sheet, szFvalue, "ER", 108 + 7 + iRowShift, 0, 10, 3)
                szFvalue = getItemData(szFsrc, "genkaToki")
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                SetStrCol(sheet, szFvalue, "CQ", 108 + 11 + iRowShift, 0, 10, 3)
                szFvalue = getItemData(szFsrc, "genkaPre")
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(10, " ")
                SetStrCol(sheet, szFvalue, "ER", 108 + 11 + iRowShift, 0, 10, 3)

                szFvalue = getItemData(szFsrc, "shokuin")
                szFvalue = szFvalue.Replace(",", "")
                szFvalue = szFvalue.PadLeft(6, " ")
                SetStrColNinzu(sheet, szFvalue, "AT", 108 + 18 + iRowShift)

                szFvalue = getItemData(szFsrc, "bunsekiNo")
                szFvalue = szFvalue.Replace(",", "")
                ' The value is padded with zeros, not spaces: "42" prints as "000042", and an
                ' empty value prints six zeros.
                szFvalue = szFvalue.PadLeft(6, "0")
                SetStrCol(sheet, szFvalue, "AT", 108 + 24 + iRowShift, 0, 6, 4)
                szFvalue = getItemData(szFsrc, "bunsekiName")
                Select Case szgTodo
                    Case "愛知県"
                        ' 愛知県 and 奈良県 write a single CD cell without merging and without
                        ' iRowShift.
                        .cells(108 + 25, "CD").Value = szFvalue
                    Case "奈良県"
                        .cells(108 + 24, "CD").Value = szFvalue
                    Case Else
                        ' The merge spans two rows, for example "CG132:GB133", so the name gets a
                        ' two-row area anchored at CG.
                        .range("CG" & (108 + 24 + iRowShift) & ":GB" & (108 + 25 + iRowShift)).Merge()
                        .cells(108 + 24 + iRowShift, "CG").Value = szFvalue
                End Select


                szFvalue = getItemData(szFsrc, "tuchiNo")
                ' This Select has only Case Else, so its body runs for every prefecture.
                Select Case szgTodo
                    Case Else
                        iTuchiRow = 151  '通知番号
                        If szFvalue.Length > 0 Then
                            ' The number is wrapped in 第 … 号 with full-width spaces. When the
                            ' number is empty, A151 is left untouched.
                            .cells(iTuchiRow + 0 + iRowShift, "A").Value = "第　" & szFvalue & "　号"
                        End If
                        szFvalue = getItemData(szFsrc, "tuchiDate")
                        ' The date is written as raw text, not split into boxes, and only when
                        ' isYukoDate accepts it.
                        If isYukoDate(szFvalue) Then
                            .cells(iTuchiRow + 0 + iRowShift, "CP").Value = szFvalue
                        End If
                        szFvalue = getItemData(szFsrc, "saisin")
                        ' Each area is merged before writing. <br> becomes a line break.
                        .range("A" & (153 + iRowShift) & ":CO" & (157 + iRowShift)).Merge()
                        .cells(153 + iRowShift, "A").Value = szFvalue.Replace("<br>", vbNewLine)
                        .range("A" & (153 + iRowShift)).HorizontalAlignment = xlCenter

                        szFvalue = getItemData(szFsrc, "saisinRiyu")
                        .range("CP" & (153 + iRowShift) & ":GD" & (157 + iRowShift)).Merge()
                        .cells(153 + iRowShift, "CP").Value = szFvalue.Replace("<br>", vbNewLine)
                        .range("CP" & (153 + iRowShift)).HorizontalAlignment = xlCenter
                End Select


                Select Case szgTodo
                    ' Only the 愛知県 layout has a fax cell (W172) and uses unmerged cells. The
                    ' others merge each area before writing and have no fax.
                    Case "愛知県"
                        szFvalue = getItemData(szFsrc, "tantoBusho")
                        .cells(170, "L").Value = szFvalue
                        szFvalue = getItemData(szFsrc, "tantoName")
                        .cells(170, "BV").Value = szFvalue
                        szFvalue = getItemData(szFsrc, "tantoTel")
                        .cells(170, "EL").Value = szFvalue
                        szFvalue = getItemData(szFsrc, "tantoFax")
                        .cells(172, "W").Value = szFvalue
                    Case Else
                        szFvalue = getItemData(szFsrc, "tantoBusho")
                        .range("O170:BF170").Merge()
                        .cells(170, "O").Value = szFvalue
                        szFvalue = getItemData(szFsrc, "tantoName")
                        .range("CC170:DQ170").Merge()
                        .cells(170, "CC").Value = szFvalue
                        szFvalue = getItemData(szFsrc, "tantoTel")
                        .range("EN170:GC170").Merge()
                        .cells(170, "EN").Value = szFvalue
                End Select

            End With
            ' This runs only when no exception occurred above, which is why the caller can treat
            ' Visible as its success signal.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try
    End Sub

    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim szName As String
        For Each objItem In sheet.Shapes
            szName = objItem.Name
            Select Case szName
                Case "Line 7", "Line 8", "Line 9", "Line 10"
                    objItem.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Removes ten named connector shapes from the template. It is called for 神奈川県 before the first
    ''' Add二重線, and the lines drawn later have KCSHAPE names, so they are never matched here.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        For Each objItem In sheet.Shapes
            Dim szName As String
            szName = objItem.Name
            Select Case szName
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20"
                    objItem.Delete()
                Case "直線コネクタ 11", "直線コネクタ 21"
                    objItem.Delete()
                Case "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    objItem.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Removes the connector shapes named 5 through 9, matched by exact name.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim szName As String
        For Each objItem In sheet.Shapes
            szName = objItem.Name
            Select Case szName
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    objItem.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads the 29 items keyed "r{row}c{i}" for i 0 to 28; for example, row 1 and i 3 give the key
    ''' "r1c3". The first character of each value goes to row exRow at column offset i*4 from AT, so
    ''' the last one lands at offset 112. An empty value leaves its cell unchanged, whereas
    ''' SetStrCol blanks it.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, ByVal row As Integer, ByVal exRow As Integer)
        Dim i As Integer = 0
        Dim szFvalue As String = ""
        Dim szItemName As String = ""
        Dim szCol As String = ""
        Dim szColStart As String = "AT"
        With sheet
            For i = 0 To 28
                szItemName = "r" & Trim(row) & "c" & Trim(i)
                szFvalue = getItemData(szFnameSjis, szItemName)
                szCol = GetSzCol(szColStart, i * 4)
                If szFvalue.Length > 0 Then
                    .cells(exRow, szCol).Value = szFvalue.Substring(0, 1)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes six characters at column offsets 0, 4, 8, 13, 17 and 21. The extra column after the
    ''' third character splits the boxes into two groups of three. Callers pad to six characters, so
    ''' indexes 0 to 5 exist.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        '人数比例を左に寄せるため 専用にした
        Dim i As Integer = 0
        Dim szValue As String = ""
        Dim szCellName As String = ""
        Dim iColStep As Integer = 0
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            iColStep = 0
            For i = 0 To 5
                If szStr.Length >= i Then
                    szValue = szStr.Substring(i, 1)
                Else
                    szValue = ""
                End If
                szCellName = GetSzCol(szCol, iColStep)
                .cells(iRow, szCellName).Value = szValue
                If i = 2 Then
                    iColStep += 5
                Else
                    iColStep += 4
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes ten characters at column offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39. The extra
    ''' column after the 1st, 4th and 7th characters splits a 10-character value into 1|234|567|890.
    ''' Callers pad to ten characters, and only indexes 0 to 9 are read.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szValue As String = ""
        Dim szCellName As String = ""
        Dim iColStep As Integer = 0
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            iColStep = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    szValue = szStr.Substring(i, 1)
                Else
                    szValue = ""
                End If
                szCellName = GetSzCol(szCol, iColStep)
                .cells(iRow, szCellName).Value = szValue
                Select Case i
                    Case 0, 3, 6
                        iColStep += 5
                    Case Else
                        iColStep += 4
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Uses the same parsing as SetStrColDate, with the output fixed to columns BA, BL and BW of
    ''' iRow.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)
        '"R6年08月06日"
        Dim iPos As Integer = 0
        Dim szNen As String = ""
        Dim szTuki As String = ""
        Dim szHi As String = ""
        ' A value that isYukoDate rejects causes an exit before any box is written, so the
        ' template contents stay in place.
        If isYukoDate(szStr) = False Then
            Exit Sub
        End If
        ' A Gregorian date is first turned into wareki text. Text that IsDate rejects is parsed as
        ' it stands.
        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        ' InStr is 1-based: Substring(0, iPos-1) takes the text before the marker and
        ' Substring(iPos) starts just after it. Example: "6年8月6日" gives "06", then "08" from
        ' "8月6日", then "06".
        iPos = InStr(szStr, "年")
        If iPos > 0 Then
            szNen = szStr.Substring(0, iPos - 1)
            szNen = Trim(szNen)
            szNen = szNen.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "月")
        If iPos > 0 Then
            szTuki = szStr.Substring(0, iPos - 1)
            szTuki = szTuki.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "日")
        If iPos > 0 Then
            szHi = szStr.Substring(0, iPos - 1)
            szHi = szHi.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        SetStrCol(sheet, szNen, "BA", iRow, 0, 2, 4)
        SetStrCol(sheet, szTuki, "BL", iRow, 0, 2, 4)
        SetStrCol(sheet, szHi, "BW", iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Splits a date into year, month and day, each zero-padded to two digits, and writes them as
    ''' two-box pairs to ER, FC and FN of iRow. A missing 年, 月 or 日 leaves that part empty, so its
    ''' two boxes are blanked.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        '"R6年08月06日"
        Dim iPos As Integer = 0
        Dim szNen As String = ""
        Dim szTuki As String = ""
        Dim szHi As String = ""
        If isYukoDate(szStr) = False Then
            Exit Sub
        End If
        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        iPos = InStr(szStr, "年")
        If iPos > 0 Then
            szNen = szStr.Substring(0, iPos - 1)
            szNen = Trim(szNen)
            szNen = szNen.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "月")
        If iPos > 0 Then
            szTuki = szStr.Substring(0, iPos - 1)
            szTuki = szTuki.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "日")
        If iPos > 0 Then
            szHi = szStr.Substring(0, iPos - 1)
            szHi = szHi.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        SetStrCol(sheet, szNen, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szTuki, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szHi, "FN", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell along row iRow1, at column offsets 0, iColStep,
    ''' 2*iColStep and so on, filling iColNum cells. Positions past the end of the string are set to
    ''' empty, so old content is cleared. When iRow2 is nonzero, characters iColNum+1 to 2*iColNum
    ''' go to the same columns on iRow2, and anything beyond is dropped.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long
        Dim szValue As String = ""
        Dim szCellName As String = ""
        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szValue = Mid(szStr, i, 1)
                Else
                    szValue = ""
                End If
                szCellName = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szCellName).Value = szValue
            Next
            ' Example: a 25-character value with 20 boxes puts characters 1–20 on iRow1 and 21–25
            ' on iRow2, and blanks the remaining 15 cells.
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szValue = Mid(szStr, i + iColNum, 1)
                    Else
                        szValue = ""
                    End If
                    szCellName = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szCellName).Value = szValue
                Next
            End If
        End With
    End Sub


    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0
        Dim height As Integer = 0
        Dim width As Integer = 0
        Dim drawX1 As Integer = 0
        Dim drawX2 As Integer = 0
        Dim drawY1 As Integer = 0
        Dim drawY2 As Integer = 0
        With sheet
            x2 = .Range(szRange1).Left
            y2 = .Range(szRange1).Top
            width = .Range(szRange2).Left + .Range(szRange2).Width - x2
            height = .Range(szRange1).Height
        End With

        drawX1 = x2
        drawX2 = x2 + width
        ' The Integer variables round with banker's rounding: for a top of 100 and a height of
        ' 13.5, height becomes 14, so the lines sit at y 105 and 109.
        drawY1 = y2 + height / 2 - 2
        drawY2 = y2 + height / 2 + 2

        drawLineExe(sheet, drawX1, drawY1, drawX2, drawY1)
        drawLineExe(sheet, drawX1, drawY2, drawX2, drawY2)
    End Sub

    ''' <summary>
    ''' Nothing is drawn while bgPrintImage is False. In that case, every double-line mark above
    ''' silently does nothing.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim objLine
        If bgPrintImage = False Then
            Exit Sub
        End If
        With sheet
            objLine = .Shapes.AddLine(x1, y1, x2, y2)

            objLine.Line.ForeColor.RGB = VB.RGB(0, 0, 0)
            ' Str puts a leading space before a non-negative number, and Trim removes it. With a
            ' counter of 4, the line is named "KCSHAPE5" and the counter becomes 5.
            objLine.Name = ("KCSHAPE" & Trim(Str(igKousinShpNum + 1)))
            objLine.Line.Visible = True
            igKousinShpNum += 1
        End With
    End Sub


End Module
