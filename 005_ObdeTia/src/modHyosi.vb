' Fills the cover sheet of an already open Excel workbook from the item file tempSjis.txt in the
' temporary folder, read through ModExcel.getItemData. FenvovexHyosiExOut clears the mark cells,
' places circle marks from two coded items and copies the number, date, address, company and
' representative fields. It then writes a count of business categories, computed by one of two
' counters chosen by ModMain.bgKani. The workbook must contain a sheet named 表紙. Errors end in a
' message box and leave Excel hidden.
Option Strict Off
Option Explicit On

Imports Ionic.Zip

Module ModHyosi
    Public Sub FenvovexHyosiExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFtmpSjis As String
        Dim objCurSheet As Object = Nothing
        Dim szData As String = ""
        Dim styheikin As String = ""
        Dim szheikin As String = ""

        szFtmpSjis = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFtmpSjis)
        szFtmpSjis = szFtmpSjis & "tempSjis.txt"
        ' When the item file is missing, it stops before touching the workbook.
        If System.IO.File.Exists(szFtmpSjis) = False Then
            MsgBox("ファイルがありません（" & szFtmpSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Try
            '表紙
            objCurSheet = objExcel.sheets("表紙")
            ModExcel.DeleteAddShape(objCurSheet)

            With objCurSheet

                Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
                ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Dim nowDate As Date = Now
                '内容をクリア
                .Cells(6, "H") = ""
                .Cells(8, "H") = ""
                .Cells(6, "O") = ""
                .Cells(7, "O") = ""
                .Cells(8, "O") = ""
                .Cells(9, "O") = ""
                .Cells(6, "V") = ""
                .Cells(7, "V") = ""
                .Cells(8, "V") = ""
                .Cells(9, "V") = ""
                styheikin = ModExcel.getItemData(szFtmpSjis, "kankoHeikin")
                ' kankoHeikin picks the row in column H: "1" marks H6, "2" marks H8, and any other
                ' value leaves both empty.
                Select Case styheikin
                    Case "1"
                        .Cells(6, "H") = "○"
                    Case "2"
                        .Cells(8, "H") = "○"
                End Select
                szheikin = ModExcel.getItemData(szFtmpSjis, "jikosihonHeikin")
                ' The second pair of marks depends on both codes. 1/1 marks O6 and V6, 1/2 marks
                ' O6 and V7, 2/1 marks O8 and V8, and 2/2 marks O9 and V9. Any other combination
                ' leaves columns O and V empty.
                Select Case styheikin
                    Case "1"
                        Select Case szheikin
                            Case "1"
                                .Cells(6, "O") = "○"
                                .Cells(6, "V") = "○"
                            Case "2"
                                .Cells(6, "O") = "○"
                                .Cells(7, "V") = "○"
                        End Select
                    Case "2"
                        Select Case szheikin
                            Case "1"
                                .Cells(8, "O") = "○"
                                .Cells(8, "V") = "○"
                            Case "2"
                                .Cells(9, "O") = "○"
                                .Cells(9, "V") = "○"
                        End Select
                End Select

                szData = ModExcel.getItemData(szFtmpSjis, "KNOdate0")
                .Cells(3, "AT") = szData

                szData = ModExcel.getItemData(szFtmpSjis, "KNOno1")
                .Cells(7, "AT") = szData

                szData = ModExcel.getItemData(szFtmpSjis, "adr")
                .Cells(18, "AM") = szData

                szData = ModExcel.getItemData(szFtmpSjis, "corpName")
                .Cells(20, "AM") = szData

                szData = ModExcel.getItemData(szFtmpSjis, "daiName")
                .Cells(22, "AM") = szData

                ' Both counters return an Integer, which Option Strict Off converts to text on
                ' assignment to szData.
                If ModMain.bgKani = True Then
                    szData = getGyoshuNumKani(szFtmpSjis)
                Else
                    szData = getGyoshuNum(szFtmpSjis)
                End If
                .Cells(41, "AV") = szData


            End With

            ' Excel is shown and the cover sheet brought to the front only when the caller asks.
            ' Otherwise the instance stays hidden and remains the caller's to handle.
            If bVisible = True Then
                objCurSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As System.Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    Private Function getGyoshuNum(ByVal szFnameSjis As String) As Integer
        Dim iGyoshu As Integer = 0
        Dim i As Integer = 0
        Dim szItem As String = ""

        iGyoshu = 0
        ' It checks the 28 items r1c0 to r1c27 and counts the non-empty ones, so values only in
        ' r1c0, r1c1 and r1c5 give 3.
        For i = 0 To 27
            szItem = "r1c" & CStr(i)
            szItem = ModExcel.getItemData(szFnameSjis, szItem)
            If szItem.Length > 0 Then
                iGyoshu = iGyoshu + 1
            End If
        Next i

        getGyoshuNum = iGyoshu

    End Function

    Private Function getGyoshuNumKani(ByVal szFnameSjis As String) As Integer
        Dim iGyoshu As Integer = 0
        Dim i As Integer = 0
        Dim szItem As String = ""

        iGyoshu = 0
        For i = 0 To 27
            szItem = "k" & CStr(i) & "c2"
            szItem = ModExcel.getItemData(szFnameSjis, szItem)
            If szItem.Length > 0 Then
                ' It reads the same 28 rows through items k0c2 to k27c2 but skips the labels
                ' listed here. A row whose value is "合計" or "その他" therefore adds nothing to the
                ' count.
                If szItem <> "(PC)" AndAlso szItem <> "（法面）" AndAlso szItem <> "（鋼橋上）" AndAlso szItem <> "その他" AndAlso szItem <> "合計" Then
                    iGyoshu = iGyoshu + 1
                End If
            End If
        Next i

        getGyoshuNumKani = iGyoshu

    End Function
End Module
