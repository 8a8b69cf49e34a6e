' Makes the construction-machinery workbook by copying the template at szgSrcFullPath to
' szgDstFullPath, opening the copy in a late-bound Excel instance and passing that instance to the
' fill routine chosen by szgTodo. Those three module-level values must be set before
' FenvovexKikaiExOutMain is called. Every branch passes True as the second argument. Excel is left
' open for the user only when the routine made it visible.
Imports System.Runtime.InteropServices.Marshal

Module ModKikai

    '建設機械計画書・建設機械使用届新規・エクセル作成
    'excel定数
    Private Const xlCenter = -4108
    Private Const xlRight = -4152
    Private Const xlLeft = -4131

    Public Sub FenvovexKikaiExOutMain()

        ' A missing template stops here, before any output file is deleted or created.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        If System.IO.File.Exists(szgDstFullPath) = True Then
            ' Cancel keeps the existing output as it is. OK deletes it first, and a failed delete
            ' shows the exception message and stops.
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Try
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Exit Sub
                End Try
            End If
        End If

        ' File.Copy does not overwrite, which is why an existing output is deleted above. A copy
        ' failure is reported here rather than by the message below.
        Try
            System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        Dim objXls As Object = Nothing
        Try
            ' Because of late binding, a machine without Excel fails here and lands in the Catch
            ' with objXls still Nothing, so QuitExcel can be handed Nothing.
            objXls = CreateObject("Excel.Application")
            objXls.workbooks.open(szgDstFullPath)

            ' The match is exact, including the full-width space in the 誓約書 case. Any other value
            ' runs no routine.
            Select Case szgTodo
                Case "北海道開発局"
                    Call FenvovexKikaiExOut北海道開発局(objXls, True)
                Case "東北地方整備局"
                    Call FenvovexKikaiExOut東北地方整備局(objXls, True)
                Case "近畿地方整備局"
                    Call FenvovexKikaiExOut近畿地方整備局(objXls, True)
                Case "近畿地方整備局　建設機械誓約書"
                    Call FenvovexKikaiExOut近畿地方整備局誓約書(objXls, True)
                Case "北海道"
                    Call FenvovexKikaiExOut北海道(objXls, True)
                Case "青森県"
                    Call FenvovexKikaiExOut青森(objXls, True)
                Case "山形県"
                    Call FenvovexKikaiExOut山形(objXls, True)
                Case "栃木県"
                    Call FenvovexKikaiExOut栃木(objXls, True)
                Case "茨城県"
                    Call FenvovexKikaiExOut茨城(objXls, True)
                Case "福井県"
                    Call FenvovexKikaiExOut福井(objXls, True)
                Case "愛知県"
                    Call FenvovexKikaiExOut愛知(objXls, True)
                Case "兵庫県"
                    Call FenvovexKikaiExOut兵庫(objXls, True)
                Case "奈良県"
                    Call FenvovexKikaiExOut奈良(objXls, True)
                Case "鳥取県"
                    Call FenvovexKikaiExOut鳥取(objXls, True)
                Case "山口県"
                    Call FenvovexKikaiExOut山口(objXls, True)
                Case "福岡県"
                    Call FenvovexKikaiExOut福岡(objXls, True)
                Case "鹿児島県"
                    Call FenvovexKikaiExOut鹿児島(objXls, True)
            End Select

            ' Each fill routine shows Excel when it has finished. One that stopped on an error or a
            ' missing data file, and an office with no routine, leave it hidden; it is closed here.
            If Not objXls.visible Then QuitExcel(objXls)

        Catch ex As Exception
            ' The copied output file is left on disk after this failure.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            QuitExcel(objXls)
        End Try

    End Sub

End Module
