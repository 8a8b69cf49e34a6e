' Fills an Excel list template from a key/value item file. The template workbook is copied to the
' destination path and opened through late-bound Excel automation, and its first sheet is
' duplicated so that each copy holds up to 30 entries. Entries come from source rows keyed
' "r{n}c{col}", and only rows whose c1 value contains "○" are written. The sheet-copy step must
' run before filling, because it creates the sheets that getSheetName names and returns the count
' that ends the fill loop.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System.Globalization

Module ModEngMeiboNew
    ''' <summary>
    ''' Name of the template sheet; getSheetName derives every copied sheet name from it, so it must
    ''' match the sheet in the source workbook.
    ''' </summary>
    Dim szgSheetNameOrg As String = "sheet1"

    Public Sub FenvovexEngMeiboExOutMainNew()
        Dim objResultExcel As Object = Nothing

        If File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        Try
            If File.Exists(szgDstFullPath) = True Then
                If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then Exit Sub

                ' The old file is deleted first because File.Copy without an overwrite flag fails
                ' when the destination exists; Cancel leaves it untouched and starts no Excel.
                File.Delete(szgDstFullPath)
            End If
            File.Copy(szgSrcFullPath, szgDstFullPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End Try

        Try
            ' The same Excel instance is passed to the filler, which alone decides whether it
            ' becomes visible.
            objResultExcel = CreateObject("Excel.Application")

            objResultExcel.workbooks.open(szgDstFullPath)

            FenvovexEngMeiboExOutNew(objResultExcel, True)

            ' Excel is made visible only when the sheets were filled; otherwise close it.
            If Not objResultExcel.visible Then QuitExcel(objResultExcel)

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            QuitExcel(objResultExcel)
        End Try
    End Sub

    ''' <summary>
    ''' Reads every cell value from tempSjis.txt in the temp folder; on a missing file or any error
    ''' it shows a message and returns without making Excel visible, which the caller treats as
    ''' failure.
    ''' </summary>
    Public Sub FenvovexEngMeiboExOutNew(ByRef objExcel As Object, bVisible As Boolean)
        Dim szTmpFolder As String
        Dim szSheetName As String
        Dim objSheet As Object


        szTmpFolder = GetTmpFolder()
        AppendBackslash(szTmpFolder)
        szTmpFolder = szTmpFolder + "tempSjis.txt"
        If File.Exists(szTmpFolder) = False Then
            MsgBox("ファイルがありません（" & szTmpFolder & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        szSheetName = szgSheetNameOrg
        objSheet = Nothing

        Dim szSrc As String = ""
        Dim lRow As Integer = 0
        Dim lNumRow As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim szCode1 As String = ""
        Dim szCode2 As String = ""
        Dim szKamoku1 As String = ""
        Dim szKamoku2 As String = ""
        Dim sTmp As String
        Dim sTmp2 As String
        Dim sTmp3 As String
        Dim q As Integer = 0
        Dim culture As CultureInfo = New CultureInfo("ja-JP", False)
        culture.DateTimeFormat.Calendar = New JapaneseCalendar()
        Try

            '必要なシート数をコピー
            objSheet = objExcel.sheets(szSheetName)
            DeleteAddShape(objSheet)
            必要なシート数をコピー(szTmpFolder, objExcel, objSheet, lNumRow)
            i = 0
            ' i is the source row index and persists across sheets, so each sheet resumes where
            ' the previous one stopped; filling ends when key r{i}c1 is missing or when j reaches
            ' lNumRow.
            While True
                objSheet = objExcel.sheets(szSheetName)
                With objSheet
                    .select()
                    Dim culture2 As CultureInfo = New CultureInfo("ja-JP", True)
                    culture2.DateTimeFormat.Calendar = New JapaneseCalendar()
                    .Cells(2, "O") = getItemData(szTmpFolder, "kyokaNo2")

                    .Cells(4, "O") = getWareki(szgKimatubi, 1)  '決算期
                    .Cells(4, "AY") = getItemData(szTmpFolder, "sinCorp")    '申請者
                    .Cells(5, "AY") = getItemData(szTmpFolder, "sinDaiName")    '役職名

                    ' Entries start at row 11 and take two rows each, so 30 entries reach row 69.
                    lRow = 11
                    q = 0
                    Do
                        szSrc = "r" & i & "c1"
                        If existItemData(szTmpFolder, szSrc) = False Then Exit While

                        szSrc = getItemData(szTmpFolder, szSrc)
                        ' An unmarked row is skipped without using a slot, because q is not
                        ' incremented for it.
                        If szSrc.IndexOf("○") < 0 Then
                            i = i + 1
                        Else
                            ''seriesを分離:30個ずつのSeriesが出る。
                            '同じseriesが連続する、そして、sheetは2行づつ使う
                            k = Int(i / 30) + 1
                            ' Series and number are derived from the source row index i; for i =
                            ' 45, Int(45/30)+1 = 2 and 45 Mod 30 + 1 = 16.
                            .Cells(lRow, "B") = CStr(k)   'series
                            '１個目
                            k = i Mod 30
                            .Cells(lRow, "F") = CStr(k + 1)   'no

                            szSrc = "r" & i & "c4"
                            szSrc = getItemData(szTmpFolder, szSrc)
                            ' The book code is written only when non-empty; otherwise the template
                            ' cell is left as it is.
                            If szSrc.Length > 0 Then
                                .Cells(lRow, "J") = szSrc       '図書コード
                            End If
                            szSrc = "r" & i & "c5"
                            szSrc = getItemData(szTmpFolder, szSrc)
                            .Cells(lRow, "V") = szSrc       '書名

                            szSrc = "r" & i & "c8"
                            sTmp = getItemData(szTmpFolder, szSrc)
                            szCode1 = getCode(sTmp)
                            szKamoku1 = getMeisho(sTmp)

                            szSrc = "r" & i & "c12"
                            sTmp2 = getItemData(szTmpFolder, szSrc)
                            szCode2 = getCode(sTmp2)
                            szKamoku2 = getMeisho(sTmp2)

                            sTmp3 = ""
                            ' The two subjects from c8 and c12 share one cell, separated by a line
                            ' break; if one is empty only the other is written, and if both are
                            ' empty the cell is cleared.
                            If szKamoku1.Length > 0 And szKamoku2.Length > 0 Then
                                sTmp3 = szKamoku1 & vbCrLf & szKamoku2
                            ElseIf szKamoku1.Length > 0 Then
                                sTmp3 = szKamoku1
                            ElseIf szKamoku2.Length > 0 Then
                                sTmp3 = szKamoku2
                            End If
                            .Cells(lRow, "AF") = sTmp3     '科目

                            sTmp3 = ""
                            ' Codes follow the same rule, and getCode and getMeisho are empty for
                            ' the same inputs, so each line in BD matches the name line in AF.
                            If szCode1.Length > 0 And szCode2.Length > 0 Then
                                sTmp3 = szCode1 & vbCrLf & szCode2
                            ElseIf szCode1.Length > 0 Then
                                sTmp3 = szCode1
                            ElseIf szCode2.Length > 0 Then
                                sTmp3 = szCode2
                            End If
                            .Cells(lRow, "BD") = sTmp3     '科目コード

                            lRow = lRow + 2
                            i = i + 1

                            '２個ずつまとめてる
                            q = q + 1

                        End If
                    Loop While q < 30
                End With

                '次のシートへ
                j = j + 1
                ' With lNumRow = 0 (no marked rows), the loop exits after the first sheet.
                If j >= lNumRow Then Exit While

                ' For j = 1 this gives "sheet1 (2)", the name of the first copy.
                szSheetName = getSheetName(j)

            End While

            ' Activates the last sheet filled before Excel is shown.
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Drops the first four characters; if the rest ends with 点, the last three characters are
    ''' removed as well, so "ABCDEFG1点" gives "EFG1点" and then "EF". Inputs of four characters or
    ''' fewer give an empty string.
    ''' </summary>
    Private Function getMeisho(szTmp As String) As String
        getMeisho = ""
        If szTmp.Length > 4 Then
            getMeisho = szTmp.Substring(4)
            ''科目の最後に点　
            If getMeisho.Substring(getMeisho.Length - 1) = "点" Then
                getMeisho = getMeisho.Substring(0, getMeisho.Length - 3)
            End If

        End If

    End Function

    ''' <summary>
    ''' Returns the first three characters, but only when the input is longer than four, the same
    ''' length test that getMeisho uses.
    ''' </summary>
    Private Function getCode(szTmp As String) As String
        getCode = ""
        If szTmp.Length > 4 Then

            getCode = szTmp.Substring(0, 3)
        End If
    End Function

    ''' <summary>
    ''' Scans r0c1, r1c1 and so on until a key is missing, counts the values containing ○, and
    ''' rounds that count up to whole sheets of 30.
    ''' </summary>
    Private Sub 必要なシート数をコピー(szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer
        Dim n As Integer
        Dim k As Integer
        Dim szSrc As String
        Dim szSheetName As String
        Dim iTmp As Integer

        szSrc = ""
        szSheetName = ""

        i = 0
        n = 0
        Do While True
            ''要素がおよそどのくらいのサイズか
            szSrc = "r" & n & "c1"
            If existItemData(szFnameSjis, szSrc) = False Then Exit Do

            szSrc = getItemData(szFnameSjis, szSrc)
            If szSrc.IndexOf("○") >= 0 Then
                i = i + 1
            End If
            n = n + 1
        Loop

        ' CInt rounds to nearest even, so the check below forces a ceiling: 31 gives 1 and then 2,
        ' 75 gives 2 and then 3, and 45 gives 2 and stays 2.
        k = CInt(i / 30)
        If k * 30 < i Then k = k + 1


        ' Each copy is placed after the previous one and is then looked up by the name Excel gives
        ' it ("sheet1 (2)", "sheet1 (3)", and so on), which getSheetName must reproduce; when k is
        ' 0 or 1, no copy is made.
        For iTmp = 2 To k
            sheet.Copy(after:=sheet)

            szSheetName = getSheetName(iTmp - 1)

            Thread.Sleep(100)
            szSheetName = getSheetName(iTmp - 1)

            ' sheet is ByRef, so the caller's reference ends on the last copy made.
            sheet = objExcel.sheets(szSheetName)
        Next

        iNumSheet = k

    End Sub

    ''' <summary>
    ''' Index 0 is the template itself, and index j maps to "sheet1 (j+1)"; for example, 2 gives
    ''' "sheet1 (3)".
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = szgSheetNameOrg & " (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
    End Function


End Module
