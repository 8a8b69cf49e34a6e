''' <summary>
''' Copies an Excel template from szgSrcFullPath to szgDstFullPath, asking before replacing an
''' existing copy. It then opens the copy through late-bound Excel automation and fills Sheet1 with
''' today's date in Japanese era form plus three stored values. The main sub handles the files and
''' starts Excel; the inner sub writes the cells and shows the window.
''' </summary>
Module ModYamanashiHokenKakunin
    Private Const szgSheetNameOrg As String = "Sheet1"
    Public Sub YamanashiHokenKakuninExOutMain()

        'テンプレートファイルの読み込みをする。
        'テンプレートファイルのコピーをする。
        '各種情報を書込む。

        If (System.IO.File.Exists(szgSrcFullPath) = False) Then
            MsgBox("元になるエクセルファイルがありませんでした", vbOKOnly + vbInformation)
            Exit Sub
        End If
        If (System.IO.File.Exists(szgDstFullPath) = True) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                ' The existing file is deleted first because File.Copy without the overwrite flag
                ' throws when the destination exists.
                System.IO.File.Delete(szgDstFullPath)
            End If
        End If

        ' The copy sits outside the Try, so I/O errors here propagate to the caller instead of
        ' showing the message box.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Try
            Dim objExcel As Object
            ' CreateObject needs Excel to be registered for COM. Any failure opening Excel or the
            ' workbook lands in the generic message below.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            YamanashiHokenKakuninExOut(objExcel, True)
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    Private Sub YamanashiHokenKakuninExOut(ByRef objExcel As Object, bVisible As Boolean)

        Dim objSheet As Object = Nothing
        Try
            '新しいシートの場所に移動する
            objSheet = objExcel.sheets(szgSheetNameOrg)
            DeleteAddShape(objSheet)
            With objSheet
                Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
                ' With the Japanese calendar set, "gg" formats as the era name and "yy" as the
                ' year within that era.
                culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

                Dim date1 = Now()
                Dim converted3Text = date1.ToString("gg yy 年 M 月 d 日", culture)

                ' 表示結果： 平成 23 年 6 月 28 日
                .cells(8, "C") = converted3Text
                .Cells(13, "E") = szgAdr
                .Cells(14, "E") = szgCorp
                .Cells(15, "E") = szgDaiName

            End With
            ' On success, Excel is left running and visible with the filled workbook open for the
            ' user.
            If (bVisible = True) Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception

            ' On error, alerts are suppressed so closing the workbooks does not prompt, and Excel
            ' is quit and released. Any error during cleanup is swallowed so the message still
            ' appears.
            Try
                objExcel.DisplayAlerts = False
                objExcel.Workbooks.Close()
                objExcel.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
            Catch
            End Try
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

End Module
