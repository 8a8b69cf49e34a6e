' Creates, extracts and inspects ZIP archives with Ionic.Zip, reading and writing entry names as
' Shift-JIS. Extraction resolves each entry against a normalized destination root and skips any
' entry whose full path would land outside it. Each public routine catches its own exceptions,
' shows a message box and returns False.
Option Explicit On
Imports System.IO
Imports Ionic.Zip
Imports Microsoft.VisualBasic.Devices

Module ModZip

    Public Function getFnameFromZipFile(szZipFname As String) As String
        Dim iSeparater As Integer = 0

        ' Strips text only up to the first slash, and only when that slash is not at index 0:
        ' dir/a.xlsx gives a.xlsx, a/b/c.txt gives b/c.txt, and /x stays /x.
        iSeparater = szZipFname.IndexOf("/")
        If iSeparater > 0 Then
            getFnameFromZipFile = szZipFname.Substring(iSeparater + 1)
        Else
            getFnameFromZipFile = szZipFname
        End If
    End Function

    Public Function makeZip(szSrcFullPath As String, szZipFullPath As String, szMsg As String) As Boolean
        Try
            Using zip As New ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))
                ' 圧縮したいファイルとフォルダーを追加する
                If szSrcFullPath.Length > 0 Then
                    If File.Exists(szSrcFullPath) Then
                        ' The empty archive path puts the file at the archive root.
                        zip.AddFile(szSrcFullPath, "")
                    End If
                End If
                If szSrcFullPath.Length > 0 Then
                    If Directory.Exists(szSrcFullPath) Then
                        zip.AddDirectory(szSrcFullPath)
                    End If
                End If

                ' 圧縮してファイルに保存する
                zip.Save(szZipFullPath)
                ' The success message appears only when szMsg is non-empty; the failure message
                ' below is shown either way.
                If szMsg.Length > 0 Then
                    MsgBox(szMsg & "が終了しました。", MsgBoxStyle.Information, "ZIPファイルにバックアップ")
                End If
            End Using
            Return True
        Catch ex As Exception
            MsgBox(szMsg & "が異常終了しました。", MsgBoxStyle.Information, "ZIPファイルにバックアップ")
        End Try
        Return False

    End Function


    Public Function extractZip(szZipFullPath As String, szDstPath As String, bDelFolder As Boolean, szMsg As String) As Boolean
        Try
            Using zip As New ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))
                ' ZIP ファイルを読み込む
                zip.Initialize(szZipFullPath)

                ' すべてのファイルとフォルダーを展開する
                Dim szRoot As String = getExtractRoot(szDstPath)
                ' Entries are checked one at a time, so an archive that mixes safe and escaping
                ' names extracts only the safe ones.
                For Each entry As ZipEntry In zip
                    If Not isInsideFolder(szRoot, entry.FileName) Then
                        Continue For
                    End If
                    ' Existing files at the destination are overwritten without prompting.
                    entry.Extract(szDstPath, ExtractExistingFileAction.OverwriteSilently)
                Next
            End Using

            If szMsg.Length > 0 Then
                MsgBox(szMsg & "が終了しました。", MsgBoxStyle.Information, "ZIPファイルから復元")
            End If
            Return True
        Catch ex As Exception
            MsgBox(szMsg & "が異常終了しました。" & ex.ToString(), MsgBoxStyle.Information, "ZIPファイルから復元")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' An empty destination means the current directory. The trailing separator ensures that
    ''' C:\dst2 cannot pass a prefix test against C:\dst.
    ''' </summary>
    Private Function getExtractRoot(szDstPath As String) As String
        Dim szRoot As String
        If String.IsNullOrEmpty(szDstPath) Then
            szRoot = Directory.GetCurrentDirectory()
        Else
            szRoot = Path.GetFullPath(szDstPath)
        End If
        If Not szRoot.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            szRoot = szRoot & Path.DirectorySeparatorChar
        End If
        Return szRoot
    End Function

    Private Function isInsideFolder(szRoot As String, szEntryName As String) As Boolean
        Dim szTarget As String = Path.GetFullPath(Path.Combine(szRoot, szEntryName))
        If Not szTarget.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            szTarget = szTarget & Path.DirectorySeparatorChar
        End If
        Return szTarget.StartsWith(szRoot, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function existFileInZipFile(szZipFullPath As String, szFname As String) As Boolean
        Try
            Using zip As New ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))
                ' ZIP ファイルを読み込む
                zip.Initialize(szZipFullPath)

                For Each entry As ZipEntry In zip
                    ' The match is exact and case-sensitive on the stored entry name, which uses /
                    ' and includes any folder prefix, so szFname must be given in the same form.
                    If entry.FileName = szFname Then
                        Return True
                    End If
                Next
            End Using

            Return False
        Catch ex As Exception
            MsgBox("existFileInZipFile() error !　" & ex.ToString(), MsgBoxStyle.Information, "ZIPファイル")
        End Try

        ' A read error is reported and then yields False, the same result as a file that is not in
        ' the archive.
        Return False

    End Function

End Module
