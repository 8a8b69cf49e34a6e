''' <summary>
''' Copies a template workbook to the destination after confirming any overwrite, opens the copy in
''' Excel, writes szgCorp into cell C6 of the named sheet and shows it. Excel is quit if it is still
''' hidden afterwards or if an error occurs.
''' </summary>
Module ModTokyoBetutoji

    Private Const szgSheetNameOrg As String = "都知事"

    Public Sub TokyoBetutojiExOutMain()

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", vbOKCancel, "エクセル出力") = vbCancel Then
                Exit Sub
            Else
                System.IO.File.Delete(szgDstFullPath)
            End If
        End If
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        ' Declared outside Try so the catch can pass it to QuitExcel; it is still Nothing if
        ' CreateObject failed.
        Dim objExcel As Object = Nothing
        Try
            objExcel = CreateObject("Excel.Application")

            objExcel.workbooks.open(szgDstFullPath)
            TokyoBetutojiExOut(objExcel, True)
            ' TokyoBetutojiExOut catches its own errors without showing Excel, so a hidden
            ' instance here means the fill failed and is quit.
            If Not CBool(objExcel.visible) Then
                QuitExcel(objExcel)
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            QuitExcel(objExcel)
        End Try
    End Sub

    Private Sub TokyoBetutojiExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim sheet As Object = Nothing

        Try
            sheet = objExcel.sheets(szgSheetNameOrg)
            DeleteAddShape(sheet)

            With sheet
                .Cells(6, "C") = szgCorp
            End With

            If bVisible Then 'TrueならVisible
                sheet.activate()
                objExcel.visible = True '画面表示
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

End Module
