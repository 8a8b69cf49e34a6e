' Produces the ISO output workbook by copying the source workbook at ModMain.szgSrcFullPath to
' ModMain.szgDstFullPath. It opens the copy in Excel and hands it to the writer for the region
' named in ModMain.szgTodo. Any Excel instance still hidden afterwards is quit here.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Windows.Forms.MessageBox

Module ModISO
    Private Const xlCenter = -4108
    Private Const xlRight = -4152
    Private Const xlLeft = -4131

    Public Sub FenvovexISOExOutMain()
        Dim objExcel As Object = Nothing
        If System.IO.File.Exists(ModMain.szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' An existing output file needs confirmation. If it cannot be deleted, for example because
        ' it is open, the run stops before anything is copied.
        If System.IO.File.Exists(ModMain.szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                System.IO.File.Delete(ModMain.szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを上書きできませんでした。開いている場合は閉じてください。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        System.IO.File.Copy(ModMain.szgSrcFullPath, ModMain.szgDstFullPath)

        Try
            objExcel = CreateObject("Excel.Application")

            objExcel.workbooks.Open(ModMain.szgDstFullPath)

            ' Only these two region names have writers. Any other value opens the copy and then
            ' quits Excel with nothing written.
            Select Case ModMain.szgTodo
                Case "東北地方整備局"
                    ModIsoTohoku.FenvovexIsoExOut東北地方整備局(objExcel, True)
                Case "福岡県"
                    ModIsoFukuoka.FenvovexIsoExOut福岡(objExcel, True)
            End Select

            ' Each writer shows Excel when it has finished. One that stopped on an error or a
            ' missing data file, and a region with no writer, leave it hidden; it is quit here.
            If Not objExcel.visible Then
                objExcel.DisplayAlerts = False
                objExcel.Quit()
                objExcel = Nothing
            End If

        Catch ex As System.Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' On failure the instance is quit if it was created, so no hidden Excel process stays
            ' behind.
            If objExcel IsNot Nothing Then
                objExcel.DisplayAlerts = False
                objExcel.Quit()
                objExcel = Nothing
            End If
        End Try

    End Sub

End Module
