Imports Ionic.Zip
Imports System.IO
Imports System.Text

Public Class frmMainZipDownload
    '   現在の動作状態を保管
    Public bgCancel As Boolean = False
    '   現在の動作状態を保管
    Public igMode As Long = 0
    ''' <summary>
    ''' These are the values of igMode. In MODE_START, Cancel closes the form. In MODE_DOWNLOAD,
    ''' Cancel only sets bgCancel.
    ''' </summary>
    Public Const MODE_START As Integer = 1
    Public Const MODE_DOWNLOAD As Integer = 2

    ''' <summary>
    ''' True extracts only the workbook named by szgNeedExcelFname, and False extracts every .xls*
    ''' entry. The value is taken from the option buttons when Next is clicked.
    ''' </summary>
    Public bgOnlyFile As Boolean = True

    ''' <summary>
    ''' The local zip path is the temp folder plus the URL's file name, so ".../data/list.zip"
    ''' becomes "...\temp\list.zip". When no required workbook name is given, only the extract-all
    ''' option can be chosen.
    ''' </summary>
    Private Sub frmMainZipDownload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ModVariable.szgZipFname = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(ModVariable.szgZipFname)
        ModVariable.szgZipFname &= Path.GetFileName(ModVariable.szgUrl)

        If Len(ModVariable.szgNeedExcelFname) = 0 Then
            optAll.Checked = True
            optOnly.Enabled = False
        Else
            optOnly.Enabled = True
        End If

        igMode = MODE_START
        bgCancel = False

        txtUrl.Text = ModVariable.szgUrl
    End Sub

    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        ' Hands the URL to the shell, which opens it with the associated program.
        System.Diagnostics.Process.Start(ModVariable.szgUrl)
    End Sub

    ''' <summary>
    ''' Download and extraction run synchronously on the UI thread. DoEvents lets the status label
    ''' repaint between steps. DownloadFile's result is ignored, so extraction is attempted in
    ''' either case.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        '   OnlyFileを特定しているかをチェック
        If optOnly.Checked = True Then
            bgOnlyFile = True
        Else
            bgOnlyFile = False
        End If

        ' Dir returns "" for a missing file. If the zip already exists, the user must confirm the
        ' overwrite, with Cancel as the default button. Otherwise the form closes without
        ' downloading.
        If Dir(szgZipFname).Length > 0 Then
            If MsgBox("同じ名前のZIPファイルがあります。ダウンロードすると、上書きされます。続行しますか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "上書き確認") = MsgBoxResult.Cancel Then
                Me.Close()
                Exit Sub
            End If

            Kill(szgZipFname)
            Windows.Forms.Application.DoEvents()
        End If

        lblStatus.Text = "ダウンロード中"
        Windows.Forms.Application.DoEvents()
        '   Zipファイルをダウンロード
        ModDownloadFile.DownloadFile(szgUrl, szgZipFname)

        lblStatus.Text = "ダウンロード終了"
        Windows.Forms.Application.DoEvents()

        '   ZIPファイルを解凍する
        If extractZipExcel(szgZipFname, szgExcelFolder, szgNeedExcelFname, bgOnlyFile) = False Then
            MsgBox("ZIPファイルの解凍が異常終了しました。", MsgBoxStyle.Information, "ZIPファイルの解凍")
        End If

        ' The form closes whether or not extraction succeeded.
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        bgCancel = True

        ' MODE_START, set on load, closes the form at once.
        Select Case igMode
            Case MODE_START
                Me.Close()

            Case MODE_DOWNLOAD
                bgCancel = True
        End Select
    End Sub

    ''' <summary>
    ''' Opens the zip with Shift_JIS entry names. In single-file mode, it extracts the first entry
    ''' whose name from getFnameFromZipFile equals szExcelFname, then stops. Otherwise it extracts
    ''' every entry whose extension starts with ".xls". Any existing target file is deleted first so
    ''' Extract does not collide with it. It returns True even when nothing matched. On error it
    ''' shows the full exception and returns False.
    ''' </summary>
    Private Function extractZipExcel(ByVal szZipFullPath As String, ByVal szDstPath As String, ByVal szExcelFname As String, ByVal bOnlyFile As Boolean) As Boolean
        Dim szFname As String = ""

        Try
            Using zip = New ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))
                zip.Initialize(szZipFullPath)

                'ZIPファイル内のディレクトリ構成を無視する
                zip.FlattenFoldersOnExtract = True

                ' With folders flattened, each entry lands directly in szDstPath. That is why the
                ' delete target is szDstPath plus the bare name.
                Dim ent As ZipEntry
                For Each ent In zip
                    If bOnlyFile = True Then
                        If getFnameFromZipFile(ent.FileName) <> szExcelFname Then
                            Continue For
                        End If

                        szFname = szDstPath
                        ModFolder.AppendBackslash(szFname)
                        szFname &= szExcelFname

                        If Len(Dir(szFname)) > 0 Then
                            File.Delete(szFname)
                        End If

                        ent.Extract(szDstPath)
                        Exit For
                    Else
                        ' The comparison ignores case, so "Book.XLSX" gives ".xlsx" and matches,
                        ' while ".csv" is skipped.
                        If Not Path.GetExtension(getFnameFromZipFile(ent.FileName)).ToLowerInvariant().StartsWith(".xls") Then
                            Continue For
                        End If

                        szFname = szDstPath
                        ModFolder.AppendBackslash(szFname)
                        szFname &= getFnameFromZipFile(ent.FileName)

                        If File.Exists(szFname) = True Then
                            File.Delete(szFname)
                        End If

                        ent.Extract(szDstPath)
                    End If
                Next
            End Using

            Return True

        Catch ex As Exception
            MsgBox("extractZipExcel() error !　" + ex.ToString(), MsgBoxStyle.Information, "ZIP解凍")
            Return False
        End Try

    End Function
End Class
