Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Windows.Forms.MessageBox

Module ModISO
    Private Const xlCenter = -4108
    Private Const xlRight = -4152
    Private Const xlLeft = -4131

    ''' <summary>
    ''' Follows the same copy-then-open steps as the power-of-attorney output. szgTodo selects the
    ''' regional writer, and any other value leaves the copy unfilled.
    ''' </summary>
    Public Sub FenvovexISOExOutMain()
        Dim objExcel As Object
        If System.IO.File.Exists(ModMain.szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        If System.IO.File.Exists(ModMain.szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            System.IO.File.Delete(ModMain.szgDstFullPath)
        End If

        ' The copy is made before Excel starts, so it remains on disk even if Excel fails to start
        ' or open it.
        System.IO.File.Copy(ModMain.szgSrcFullPath, ModMain.szgDstFullPath)

        Try
            objExcel = CreateObject("Excel.Application")

            objExcel.workbooks.Open(ModMain.szgDstFullPath)

            Select Case ModMain.szgTodo
                Case "東北地方整備局"
                    ModIsoTohoku.FenvovexIsoExOut東北地方整備局(objExcel, True)
                Case "福岡県"
                    ModIsoFukuoka.FenvovexIsoExOut福岡(objExcel, True)
            End Select

        Catch ex As System.Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

End Module
