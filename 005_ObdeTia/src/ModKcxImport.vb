' Restores a folder from a file built by makeKcxFile. It checks and strips the five-byte header,
' then unzips the result into the work folder to recover contents.enc. That file is passed to
' AesDecode and the output zip is extracted into the emptied destination. Each ...UTF.txt file is
' then turned back into a Shift-JIS ...SJIS.txt file, and the work files are deleted.
Imports System.IO

Module ModKcxImport

    Public Function extractKcxFile(ByVal szKcxFname As String, ByVal szDstPath As String) As Boolean
        AppendBackslash(szDstPath)

        '############ 作業ディレクトリの場所を設定
        Dim szZipFname As String = GetTmpFolder() & "contents2.zip"

        ' This is the only path that returns False. Here the destination has not been touched yet.
        If delHeadderKcxFile(szKcxFname, szZipFname) = False Then
            MsgBox("このファイルは、正しいKCXファイル形式ではありません。", MsgBoxStyle.Information)
            Return False
        End If

        ' This places contents.enc at the path read below.
        extractZip(szZipFname, getExtLastBackSlash(GetWorkFolder()), "")

        '############ UTFの情報ファイルの場所を設定
        Dim szInfoFnameUTF As String = GetWorkFolder() & "fileUTF.inf"

        Dim szEncFname As String = GetWorkFolder() & "contents.enc"
        Dim szZipFname2 As String = GetTmpFolder() & "contents.zip"

        '############ contents.encを復号化する
        AesDecode(szEncFname, szZipFname2)

        ' Files already in the destination are removed before the decrypted contents are extracted.
        deleteAllFile(szDstPath)

        '############ すべてのファイルを解凍
        extractZip(szZipFname2, getExtLastBackSlash(szDstPath), "")


        '############ すべてのファイルをSJISに変換
        ' テキストファイルをすべてSJISに変換
        Dim szSrcFname As String = ""
        Dim szNewPath As String = ""
        Dim di As DirectoryInfo = New DirectoryInfo(getExtLastBackSlash(szDstPath))
        Dim files() As FileInfo
        files = di.GetFiles("*UTF.txt", SearchOption.AllDirectories)

        For Each f As FileInfo In files
            szSrcFname = f.FullName
            ' Example: dataUTF.txt becomes dataSJIS.txt. Replace changes every "UTF" in the name,
            ' not just the last one.
            szNewPath = Path.Combine(f.DirectoryName, f.Name.Replace("UTF", "SJIS"))
            cnvFileUtf8toSJIS(szSrcFname, szNewPath)
        Next

        ' The UTF-8 files are deleted only after all conversions, as on export.
        For Each f As FileInfo In files
            IO.File.Delete(f.FullName)
        Next


        '############ 作業ファイルを削除
        System.IO.File.Delete(szZipFname)
        System.IO.File.Delete(szZipFname2)
        System.IO.File.Delete(szEncFname)
        System.IO.File.Delete(szInfoFnameUTF)

        Return True
    End Function

    ''' <summary>
    ''' Reads the whole file and accepts it only if it starts with the five bytes written by
    ''' addHeaderKcxFile. The remaining bytes are written to dstFname.
    ''' </summary>
    Private Function delHeadderKcxFile(ByVal srcFname As String, ByVal dstFname As String) As Boolean

        Dim fInp As System.IO.FileStream = New FileStream(srcFname, FileMode.Open, FileAccess.Read)

        ' For an empty file, the upper bound of -1 gives a zero-length array, which the check
        ' below rejects.
        Dim bBuf(fInp.Length - 1) As Byte

        fInp.Read(bBuf, 0, fInp.Length)
        fInp.Close()

        If bBuf.Length < 5 Then Return False
        If bBuf(0) <> &H4B Then Return False
        If bBuf(1) <> &H43 Then Return False
        If bBuf(2) <> &H58 Then Return False
        If bBuf(3) <> &H30 Then Return False
        If bBuf(4) <> &H30 Then Return False

        Dim fOut As System.IO.FileStream = New FileStream(dstFname, FileMode.Create, FileAccess.Write)

        ' Example: a 105-byte input writes bytes 5 to 104, which is the original 100-byte zip.
        fOut.Write(bBuf, 5, bBuf.Length - 5)
        fOut.Close()

        Return True
    End Function

End Module
