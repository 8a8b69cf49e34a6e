' Fills a copy of an Excel workbook with data read by key from a temporary text file, using
' late-bound COM automation and twenty item rows per sheet. The entry routine copies the source
' workbook to the destination, opens it in a new Excel instance and passes it to the fill routine.
' That routine deletes existing shapes, copies the form sheet once for each extra page, and then
' fills the pages in order. On each page it writes header cells, draws double lines through the
' addressee rows that were not chosen, and fills the item rows. The fill routine sets the
' module-level sheet name, and the sheet-naming function reads it, so the name must be assigned
' before any copy is looked up.
Option Strict Off
Option Explicit On

Imports System.IO
Module ModKeizokuKoyo

    ''' <summary>
    ''' Base name of the form sheet. It is reassigned from the prefecture value on every fill, and
    ''' every page name is built from it.
    ''' </summary>
    Private szgSheetNameOrg As String = "様式３（継続雇用）"

    ''' <summary>
    ''' Stops if the source file is missing. An existing destination is overwritten only after the
    ''' user confirms, and it is deleted first so the copy can succeed.
    ''' </summary>
    Public Sub FenvovexKeizokuKoyoExOutMain()

        If File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        If File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            File.Delete(szgDstFullPath)
        End If
        File.Copy(szgSrcFullPath, szgDstFullPath)

        Dim objExcel As Object = Nothing
        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            Call Keisin継続雇用ExOut(objExcel)
            ' The fill routine makes Excel visible when it finishes. If it fails, it catches the
            ' error itself and only shows a message, so a still-hidden instance is quit here
            ' rather than left running.
            If Not objExcel.visible Then
                Call QuitExcel(objExcel)
            End If
        Catch ex As Exception
            'エラー時の処理
            Call QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Expects the destination workbook to be open already. bVisible decides whether the last
    ''' filled sheet is activated and Excel is shown at the end.
    ''' </summary>
    Public Sub Keisin継続雇用ExOut(ByRef objExcel As Object, Optional ByVal bVisible As Boolean = True)
        Dim szFname As String
        Dim szSheetname As String

        ' The form sheet has a different name for these two prefectures, and the chosen name is
        ' also the base for the copied page names.
        If szgTodo = "富山県" Then
            szgSheetNameOrg = "様式第3号（継続雇用）"
        ElseIf szgTodo = "徳島県" Then
            szgSheetNameOrg = "継続雇用制度"
        Else
            szgSheetNameOrg = "様式３（継続雇用）"
        End If

        szFname = GetTmpFolder()
        AppendBackslash(szFname)
        szFname = szFname & "tempSjis.txt"

        ' All data comes from this file through getItemData, so nothing is written when the file
        ' is missing.
        If (Not File.Exists(szFname)) Then
            MsgBox("ファイルがありません（" & szFname & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        szSheetname = szgSheetNameOrg
        Dim objSheet As Object = Nothing
        Dim szSheetBuf As String = ""
        Dim iRow As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim iPageNo As Integer = 0
        Dim iItemNo As Integer = 0

        Dim culture As New System.Globalization.CultureInfo("ja-JP", False)
        culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()


        Try
            With objExcel
                objSheet = .sheets(szSheetname) 'objSheet名をセット

                'オートシェイプ削除
                Call DeleteAddShape(objSheet)

                '必要および件数分シートコピー
                Call 必要なシート数をコピー(szFname, objExcel, objSheet, iSheetNum)


                ' Makes one pass per page. The first pass uses the base sheet and later passes use
                ' the copy names from getSheetName, until iSheetNum pages are done. With zero
                ' items the count is zero, but the first page is still filled once.
                Do

                    objSheet = .sheets(szSheetname) 'objSheet名をセット

                    With objSheet

                        .Cells(11, "A") = ""
                        .Cells(12, "A") = ""
                        .Cells(13, "A") = ""
                        .Cells(14, "A") = ""
                        .Cells(15, "A") = ""


                        szSheetBuf = getItemData(szFname, "date")
                        .Cells(11, "AS") = szSheetBuf
                        .Cells(11, "K") = "地方整備局長"
                        .Cells(12, "K") = "北海道開発局長"
                        .Cells(13, "K") = "知事"

                        ' The three addressee lines are rows 11 to 13. The chosen one is left
                        ' alone and the other two get a double line from E to T, so any other
                        ' value strikes nothing through.
                        szSheetBuf = getItemData(szFname, "sinKubun")

                        Select Case szSheetBuf
                            Case "地方整備局長"
                                Call Add二重線(objSheet, "E12", "T12")
                                Call Add二重線(objSheet, "E13", "T13")
                            Case "北海道開発局長"
                                Call Add二重線(objSheet, "E11", "T11")
                                Call Add二重線(objSheet, "E13", "T13")
                            Case "知事"
                                Call Add二重線(objSheet, "E11", "T11")
                                Call Add二重線(objSheet, "E12", "T12")
                        End Select

                        szSheetBuf = getItemData(szFname, "sinSei")
                        .Cells(11, "E") = szSheetBuf
                        szSheetBuf = getItemData(szFname, "sinTiji")
                        .Cells(13, "E") = szSheetBuf


                        .Cells(13, "AI") = "住所"
                        .Cells(14, "AI") = "商号又は名称"
                        .Cells(15, "AI") = "代表者氏名"
                        .Cells(15, "BL") = "印"

                        szSheetBuf = getItemData(szFname, "sinAdr")
                        .Cells(13, "AR") = szSheetBuf
                        szSheetBuf = getItemData(szFname, "sinCorp")
                        .Cells(14, "AR") = szSheetBuf
                        szSheetBuf = getItemData(szFname, "sinDaiName")
                        .Cells(15, "AR") = szSheetBuf

                        .Cells(15, "AR").HorizontalAlignment = xlLeft

                        iRow = 19
                        For idx2 As Integer = 0 To 19

                            ' Item keys continue across pages. On the third page (iPageNo 2), idx2
                            ' 0 reads r40c1, r40c2 and r40c3 into row 19, and idx2 19 reads the
                            ' r59 keys into row 38.
                            iItemNo = idx2 + iPageNo * 20
                            szSheetBuf = "r" & iItemNo & "c1"
                            szSheetBuf = getItemData(szFname, szSheetBuf) '申請区分
                            ' The text format is set before writing so that Excel keeps the value
                            ' as text instead of converting it to a number or date.
                            If szSheetBuf.Length > 0 Then
                                .Range("E" & iRow).NumberFormatLocal = "@"
                                .Cells(iRow, "E") = szSheetBuf '
                            End If

                            szSheetBuf = "r" & iItemNo & "c2"
                            szSheetBuf = getItemData(szFname, szSheetBuf) '雇用するもの及び実施時期
                            If szSheetBuf.Length > 0 Then
                                .Cells(iRow, "L") = szSheetBuf '時期
                            End If
                            szSheetBuf = "r" & iItemNo & "c3"
                            szSheetBuf = getItemData(szFname, szSheetBuf) '数量
                            ' The third column is written only for these two prefectures; for any
                            ' other, column AM keeps the template's content.
                            Select Case szgTodo
                                Case "青森県", "富山県"
                                    .Cells(iRow, "AM") = szSheetBuf '数量
                            End Select

                            iRow = iRow + 1
                        Next idx2

                    End With

                    iPageNo = iPageNo + 1
                    If iPageNo >= iSheetNum Then
                        Exit Do
                    End If
                    ' The name must match the one Excel gave the copy in 必要なシート数をコピー.
                    szSheetname = getSheetName(iPageNo)

                Loop
                ' objSheet holds the last page filled, so that page is the one shown.
                If bVisible Then
                    objSheet.activate()
                    objExcel.visible = True
                End If

            End With



        Catch ex As Exception
            'エラー時の処理
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws a double line from the left edge of szRange1 to the right edge of szRange2, centred in
    ''' szRange1's row. For a row with Top 100 and Height 20, the lines are drawn at y 108 and 112.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim x0 As Integer = 0
        Dim y0 As Integer = 0
        Dim widths As Integer = 0
        Dim height As Integer = 0
        Dim drawx1 As Integer = 0
        Dim drawx2 As Integer = 0
        Dim drawy1 As Integer = 0
        Dim drawy2 As Integer = 0

        With sheet
            x0 = .Range(szRange1).Left
            y0 = .Range(szRange1).Top
            widths = .Range(szRange2).Left + .Range(szRange2).Width - x0
            height = .Range(szRange1).Height
        End With
        drawx1 = x0
        drawx2 = x0 + widths
        '線
        drawy1 = y0 + height / 2 - 2
        drawy2 = y0 + height / 2 + 2
        Call drawLineExe(sheet, drawx1, drawy1, drawx2, drawy1)
        Call drawLineExe(sheet, drawx1, drawy2, drawx2, drawy2)

    End Sub
    ''' <summary>
    ''' Adds one black line shape and names it from the shared shape counter, so each drawn line
    ''' gets a distinct KCSHAPE name. Nothing is drawn when bgPrintImage is False.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim oShp As Object

        If bgPrintImage = False Then Exit Sub

        oShp = sheet.Shapes.AddLine(x1, y1, x2, y2)
        With oShp
            .Line.ForeColor.RGB = RGB(0, 0, 0) '文字色黒
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            .Line.Visible = True
        End With

        igKousinShpNum = igKousinShpNum + 1

    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell on row iRow1, starting at column szCol and moving
    ''' iColStep columns each time through GetSzCol. When iRow2 is non-zero, the characters after
    ''' the first iColNum go to row iRow2. Cells past the end of the string are cleared, so "ABCDE"
    ''' with iColNum 3 puts A, B and C on row 1, and D, E and an empty cell on row 2.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)
        Dim loopCnt As Long
        Dim setData As String
        Dim setCell As String


        With sheet
            For loopCnt = 1 To iColNum
                If Len(szStr) >= loopCnt Then
                    setData = Mid(szStr, loopCnt, 1)
                Else
                    setData = ""
                End If
                '行1
                setCell = GetSzCol(szCol, (loopCnt - 1) * iColStep) & Trim(iRow1)
                .Range(setCell).Value = setData
            Next loopCnt

            If iRow2 Then
                For loopCnt = 1 To iColNum
                    If Len(szStr) >= loopCnt + iColNum Then
                        setData = Mid(szStr, loopCnt + iColNum, 1)
                    Else
                        setData = ""
                    End If
                    '行2
                    setCell = GetSzCol(szCol, (loopCnt - 1) * iColStep) & Trim(iRow2)
                    .Range(setCell).Value = setData
                Next loopCnt

            End If
        End With

    End Sub
    ''' <summary>
    ''' Counts items as the unbroken run of existing keys r0c1, r1c1 and so on, so a gap ends the
    ''' count. The page count is items over 20 rounded up. For example, 45 items gives 2.25, which
    ''' is stored as 2; because 40 is less than 45, the count becomes 3.
    ''' </summary>
    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim itemNum As Integer = 0
        Dim idx As Integer = 0
        Dim sheetNum As Integer = 0
        Dim szItemNo As String = ""
        Dim szSheetname As String = ""

        Dim loopCnt As Integer

        itemNum = 0
        Do
            szItemNo = "r" & itemNum & "c1"

            If existItemData(szFnameSjis, szItemNo) = False Then Exit Do
            itemNum = itemNum + 1
        Loop

        '件数 / 20件
        sheetNum = itemNum / 20
        If sheetNum * 20 < itemNum Then
            sheetNum = sheetNum + 1
        End If

        ' Each copy is placed right after the current sheet, and sheet then points at the new
        ' copy, so pages stay in order. The copies are made from the template after its shapes
        ' were deleted and before any data is written.
        For loopCnt = 2 To sheetNum
            sheet.Copy(after:=sheet)
            szSheetname = getSheetName(loopCnt - 1)
            System.Threading.Thread.Sleep(100)
            szSheetname = getSheetName(loopCnt - 1)
            sheet = objExcel.sheets(szSheetname)
        Next loopCnt

        ' Gives the caller the number of pages to fill, which is zero when no items exist.
        iNumSheet = sheetNum

    End Sub

    ''' <summary>
    ''' Page 0 uses the base name and page n uses the base name followed by " (n+1)". So page 1 is
    ''' "様式３（継続雇用） (2)", which matches how Excel names a copied sheet.
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String

        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function


End Module
