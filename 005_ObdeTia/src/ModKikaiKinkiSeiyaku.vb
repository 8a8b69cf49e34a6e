''' <summary>
''' Fills the pledge worksheet of a workbook already open in the passed Excel object from keyed
''' values in tempSjis.txt under the temp folder, read through ModExcel.getItemData. It writes them
''' into fixed cells, formatting the date in the Japanese era calendar, and shows Excel only when
''' asked.
''' </summary>
Module ModKikaiKinkiSeiyaku
    Const szgSheetNameOrg As String = "建設機械誓約書"
    Public Sub FenvovexKikaiExOut近畿地方整備局誓約書(ByRef objExcel As Object, bVisible As Boolean)

        Dim sTmpFileName As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(sTmpFileName)

        sTmpFileName &= "tempSjis.txt"

        ' Without the data file it stops here, before Excel is touched.
        If System.IO.File.Exists(sTmpFileName) = False Then
            MsgBox("ファイルがありません（" & sTmpFileName & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim szSubmitDate As String = ""
        Dim szSheetNameTemp As String = ""

        Dim cultureJpJP As New System.Globalization.CultureInfo("ja-JP", False)
        ' With JapaneseCalendar, "g" gives the era name and "y" the era year, so 2020-04-01
        ' becomes 令和 2 年 4 月 1 日.
        cultureJpJP.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

        Try
            ' Late-bound access; a missing sheet throws and lands in the Catch below.
            objSheet = objExcel.sheets(szgSheetNameOrg)

            'マクロのオートシェイプ挿入を削除
            ModExcel.DeleteAddShape(objSheet)

            szSheetNameTemp = szgSheetNameOrg

            objSheet = objExcel.sheets(szSheetNameTemp)


            With objSheet

                Dim szAdr As String = ""
                Dim szCorpName As String = ""
                Dim szDaiName As String = ""

                szAdr = ModExcel.getItemData(sTmpFileName, "adr")        'アドレスバインダー
                szCorpName = ModExcel.getItemData(sTmpFileName, "corp")
                szDaiName = ModExcel.getItemData(sTmpFileName, "daiName")
                ' Empty values leave the template's cell unchanged.
                If szCorpName.Length > 0 Then
                    .Cells(22, "F") = szCorpName
                End If
                If szDaiName.Length > 0 Then
                    .Cells(23, "F") = szDaiName
                End If
                szSubmitDate = ModExcel.getItemData(sTmpFileName, "date")
                If szSubmitDate.Length > 0 Then
                    ' A date that does not parse is skipped without a message.
                    If IsDate(szSubmitDate) Then
                        Dim sDate As Date = CDate(szSubmitDate)
                        .Cells(19, "E") = sDate.ToString("g y 年 M 月 d 日", cultureJpJP)

                    End If

                End If
            End With

            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True

            End If


        Catch ex As Exception
            ' Any failure gets this one message, and cells already written stay written.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

End Module
