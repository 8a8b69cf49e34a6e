''' <summary>
''' Wraps the DotNetZip ZipFile class to back up a file or folder into a zip, restore an archive,
''' and test for an entry by name. All three use Shift_JIS for entry names. makeZip and extractZip
''' report the outcome with message boxes and return False instead of throwing.
''' </summary>
Module ModZip

    ''' <summary>
    ''' Drops everything up to and including the first "/", so "data/sub/a.txt" gives "sub/a.txt". A
    ''' name with no slash, or one starting with "/", is returned unchanged.
    ''' </summary>
    Public Function getFnameFromZipFile(ByVal szZipFname As String) As String

        getFnameFromZipFile = ""

        Dim i As Integer = 0
        i = szZipFname.IndexOf("/")

        If i > 0 Then
            getFnameFromZipFile = szZipFname.Substring(i + 1)
        Else
            getFnameFromZipFile = szZipFname
        End If

    End Function

    Public Function makeZip(ByVal szSrcFullPath As String, ByVal szZipFullPath As String, ByVal szMsg As String) As Boolean

        Try

            Using zip As New Ionic.Zip.ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))

                ' The path is tried first as a file and then as a folder. A single file is stored
                ' at the archive root, and if the path is neither, an empty archive is still
                ' saved.
                If szSrcFullPath.Length > 0 Then
                    If System.IO.File.Exists(szSrcFullPath) Then
                        zip.AddFile(szSrcFullPath, "")
                    End If
                End If
                If szSrcFullPath.Length > 0 Then
                    If System.IO.Directory.Exists(szSrcFullPath) Then
                        zip.AddDirectory(szSrcFullPath)
                    End If
                End If

                zip.Save(szZipFullPath)
                ' The success message appears only when szMsg is non-empty, but the failure
                ' message in the Catch block is shown regardless.
                If szMsg.Length > 0 Then MsgBox(szMsg & "が終了しました。", MsgBoxStyle.Information, "ZIPファイルにバックアップ")

            End Using
            Return True

        Catch ex As Exception
            MsgBox(szMsg & "が異常終了しました。", MsgBoxStyle.Information, "ZIPファイルにバックアップ")
            Return False
        End Try

    End Function

    Public Function extractZip(ByVal szZipFullPath As String, ByVal szDstPath As String, ByVal szMsg As String) As Boolean

        Try
            Using zip As New Ionic.Zip.ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))
                zip.Initialize(szZipFullPath)

                'zipファイル内のファイルを一つずつ解凍
                For Each item As Ionic.Zip.ZipEntry In zip
                    ' Existing files at the destination are replaced without prompting.
                    item.Extract(szDstPath, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
                Next
            End Using

            If szMsg.Length > 0 Then
                MsgBox(szMsg & "が終了しました。", MsgBoxStyle.Information, "ZIPファイルから復元")
            End If

            Return True

        Catch ex As Exception
            MsgBox(szMsg & "が異常終了しました。" & ex.ToString(), MsgBoxStyle.Information, "ZIPファイルから復元")
            Return False
        End Try

    End Function

    Public Function existFileInZipFile(ByVal szZipFullPath As String, ByVal szFname As String) As Boolean

        Try

            Using zip As New Ionic.Zip.ZipFile(System.Text.Encoding.GetEncoding("shift_jis"))
                zip.Initialize(szZipFullPath)

                'zipファイル内ファイル調査
                For Each item As Ionic.Zip.ZipEntry In zip
                    ' The match is against the whole entry name, including any folder part, so a
                    ' bare file name matches only a root-level entry.
                    If item.FileName = szFname Then
                        Return True
                    End If
                Next
            End Using

            Return False

        Catch ex As Exception
            MsgBox("existFileInZipFile() error !　" & ex.ToString(), MsgBoxStyle.Information, "ZIPファイル")
            Return False
        End Try

    End Function

End Module
