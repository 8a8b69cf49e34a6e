' Test form for compressing and extracting with makeZip and extractZip. On load it shows the
' source and ZIP paths held in the globals szgZipSrcFolder and szgZipFname. The two browse buttons
' update those globals and their text boxes together. The compress and extract buttons read the
' text boxes, so paths typed by hand are used as well.
Option Strict Off
Option Explicit On

Public Class frmMain
    Private Sub btnExe_Click(sender As Object, e As EventArgs) Handles btnExe.Click
        Dim szSrcFullPath As String
        Dim szZipFullPath As String
        Dim szDstFolder As String
        Dim blRtn As Boolean

        szSrcFullPath = txtSrcFname.Text
        szZipFullPath = txtZipFname.Text
        ' makeZip signals failure by returning False, so the result only decides
        ' which message box is shown.
        blRtn = makeZip(szSrcFullPath, szZipFullPath, "")
        If blRtn = False Then
            MsgBox("圧縮に失敗しました。")
        Else
            MsgBox("圧縮が正常に終了しました。")
        End If
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        Dim szZipFullPath As String
        Dim szDstFolder As String
        Dim blRtn As Boolean

        szZipFullPath = txtZipFname.Text
        ' Extraction always writes to the fixed folder D:\testExtract, whatever ZIP path is given.
        szDstFolder = "D:\testExtract"
        blRtn = extractZip(szZipFullPath, szDstFolder, False, "")
        If blRtn = False Then
            MsgBox("解凍に失敗しました")
        Else
            MsgBox("解凍が正常に終了しました")
        End If
    End Sub

    Private Sub btnChgSrcFname_Click(sender As Object, e As EventArgs) Handles btnChgSrcFname.Click
        Dim szSrcFullPath As String

        ' An empty result means the dialog was cancelled, and the early exit keeps the previous
        ' global and text box value.
        szSrcFullPath = getSrcFname()
        If szSrcFullPath.Length = 0 Then
            Exit Sub
        End If
        ' The picked file's full path is stored in szgZipSrcFolder, the global that Main passes to
        ' makeZip as its source.
        szgZipSrcFolder = szSrcFullPath
        txtSrcFname.Text = szgZipSrcFolder
    End Sub

    Public Function getSrcFname() As String
        Dim openFileDialog1 As New OpenFileDialog

        ' The dialog opens on the current global's file name and folder, so it starts where the
        ' last pick or the ini setting left off.
        openFileDialog1.FileName = System.IO.Path.GetFileName(szgZipSrcFolder)
        openFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(szgZipSrcFolder)
        openFileDialog1.Filter = _
            "bakファイル(*.bak)|*.bak|すべてのファイル(*.*)|*.*"
        openFileDialog1.FilterIndex = 0
        openFileDialog1.Title = _
            "元になるエクセルファイルを指定してください"
        openFileDialog1.RestoreDirectory = True
        openFileDialog1.CheckPathExists = True
        getSrcFname = ""
        ' Any result other than OK, such as Cancel, leaves the return value empty.
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            getSrcFname = openFileDialog1.FileName
        Else
        End If
    End Function

    Private Sub btnChgZipFname_Click(sender As Object, e As EventArgs) Handles btnChgZipFname.Click
        Dim szZipFullPath As String

        szZipFullPath = getZipFname()
        If szZipFullPath.Length = 0 Then
            Exit Sub
        End If
        ' Updating the global keeps szgZipFname in step with the text box, and getZipFname reads
        ' the global for its start folder next time.
        szgZipFname = szZipFullPath
        txtZipFname.Text = szgZipFname
    End Sub

    Private Function getZipFname() As String
        Dim saveFileDialog1 As New SaveFileDialog

        ' The file name comes from the text box but the start folder from szgZipFname, so a
        ' typed-in path only affects the name.
        saveFileDialog1.FileName = System.IO.Path.GetFileName(txtZipFname.Text)
        ' はじめのファイル名を指定する
        ' はじめに表示されるフォルダを指定する
        saveFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(szgZipFname)
        ' [ファイルの種類]に表示されるオプションを指定する
        saveFileDialog1.Filter = _
                "zipファイル(*.zip)|*.zip|すべてのファイル(*.*)|*.*"

        ' [ファイルの種類]ではじめに選択されるものを指定する
        saveFileDialog1.FilterIndex = 0
        ' タイトルを設定する
        saveFileDialog1.Title = _
            "保存するファイルを確認してください"
        ' ダイアログボックスを閉じる前に現在のディレクトリを復元する
        saveFileDialog1.RestoreDirectory = True
        ' 既に存在するファイル名を指定したとき警告する
        ' デフォルトでTrueなので指定する必要はない
        saveFileDialog1.OverwritePrompt = True
        ' 存在しないパスが指定されたとき警告を表示する
        ' デフォルトでTrueなので指定する必要はない
        saveFileDialog1.CheckPathExists = True
        ' ダイアログを表示する
        getZipFname = ""
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリックされたとき、選択されたファイル名を返す
            getZipFname = saveFileDialog1.FileName
        Else
        End If
    End Function

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '画面を表示したときの初期設定処理
        '　元ファイル名、ZIPファイル名を画面に表示する
        txtSrcFname.Text = szgZipSrcFolder
        ' Shows whatever the globals hold when the form loads; if ReadIniFile found no ini file,
        ' they keep their earlier values.
        txtZipFname.Text = szgZipFname
    End Sub
End Class
