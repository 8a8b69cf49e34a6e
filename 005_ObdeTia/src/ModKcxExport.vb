Imports System.IO
Imports System.Text

Module ModKcxExport

    Public Sub makeKcxFile(ByVal szSrcPath As String, ByVal szKcxFname As String)
        ' Any earlier output is removed first.
        If IO.File.Exists(szKcxFname) Then
            IO.File.Delete(szKcxFname)
        End If
        AppendBackslash(szSrcPath)
        Dim szNewPath As String = ""

        '############ テキストファイルをすべてUTFに変換
        Dim di As DirectoryInfo = New DirectoryInfo(getExtLastBackSlash(szSrcPath))
        Dim files() As FileInfo
        ' The list is taken once, before conversion, so both loops below act on the same original
        ' files.
        files = di.GetFiles("*SJIS.txt", SearchOption.AllDirectories)

        For Each f As FileInfo In files
            Dim szSrcFname As String = f.FullName
            ' Example: for dataSJIS.txt, iMark is 4, and the name becomes "data" & "UTF" & ".txt"
            ' = dataUTF.txt. The search ignores case and finds the last match, and +4 skips the
            ' marker.
            Dim iMark As Integer = f.Name.LastIndexOf("SJIS", StringComparison.OrdinalIgnoreCase)
            szNewPath = Path.Combine(f.DirectoryName, f.Name.Substring(0, iMark) & "UTF" & f.Name.Substring(iMark + 4))
            cnvFileSJIStoUtf8(szSrcFname, szNewPath)
        Next

        ' Originals are removed only after every conversion, so only the UTF-8 copies get zipped.
        For Each f As FileInfo In files
            IO.File.Delete(f.FullName)
        Next

        '############ 作業ファイルの場所を設定
        Dim szZipFname As String = GetTmpFolder() & "contents.zip"

        '############ すべてzipに圧縮する
        makeZip(getExtLastBackSlash(szSrcPath), szZipFname, "")

        '############ すべてのファイルを削除
        deleteAllFile(szSrcPath)

        '############ すべてのファイルをcontents.encに暗号化する
        Dim szEncFname As String = GetWorkFolder() & "contents.enc"
        ' The plain zip is deleted right after this, so only its encrypted form goes into the
        ' final file.
        AesEncode(szZipFname, szEncFname)

        '############ いったんzipファイルを消す
        System.IO.File.Delete(szZipFname)

        '############ ワークディレクトリをcontents2.zipに圧縮
        Dim szNewZipFname As String = GetTmpFolder() & "contents2.zip"
        ' The whole work folder is zipped, so contents.enc goes along with anything else kept
        ' there.
        makeZip(getExtLastBackSlash(GetWorkFolder()), szNewZipFname, "")

        '############ contents2.zipにヘッダーを付加しkcxファイルを保存
        addHeaderKcxFile(szNewZipFname, szKcxFname)


        ' ############ 作業ファイルの削除
        System.IO.File.Delete(szNewZipFname)
        System.IO.File.Delete(szEncFname)

    End Sub

    ''' <summary>
    ''' Writes srcFname to dstFname with five fixed bytes in front. delHeadderKcxFile checks for and
    ''' strips the same bytes.
    ''' </summary>
    Private Function addHeaderKcxFile(ByVal srcFname As String, ByVal dstFname As String) As Boolean

        Dim fInp As System.IO.FileStream = New FileStream(srcFname, FileMode.Open, FileAccess.Read)

        ' An upper bound of Length + 4 gives Length + 5 elements. For example, a 100-byte zip
        ' fills a 105-byte buffer, with the zip at bytes 5 to 104.
        Dim bBuf(fInp.Length - 1 + 5) As Byte
        bBuf(0) = &H4B
        bBuf(1) = &H43
        bBuf(2) = &H58
        bBuf(3) = &H30
        bBuf(4) = &H30

        fInp.Read(bBuf, 5, fInp.Length)
        fInp.Close()

        Dim fOut As System.IO.FileStream = New FileStream(dstFname, FileMode.Create, FileAccess.Write)

        fOut.Write(bBuf, 0, bBuf.Length)
        fOut.Close()

        Return True
    End Function

    ''' <summary>
    ''' Deletes files matching *.* at every depth but leaves the folders themselves.
    ''' </summary>
    Function deleteAllFile(ByVal szPath As String) As Boolean
        Dim di As DirectoryInfo = New DirectoryInfo(getExtLastBackSlash(szPath))
        Dim files() As FileInfo
        files = di.GetFiles("*.*", SearchOption.AllDirectories)

        For Each f As FileInfo In files
            IO.File.Delete(f.FullName)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads the whole file into memory and rewrites it as Shift-JIS, replacing any existing
    ''' destination.
    ''' </summary>
    Function cnvFileUtf8toSJIS(ByVal szSrcFname As String, ByVal szDstFname As String) As Boolean

        Dim ds As DataSet
        ds = New DataSet()

        '出力ファイルが既にあるときは削除
        If Len(Dir(szDstFname)) > 0 Then
            IO.File.Delete(szDstFname)
        End If

        Using sr As New StreamReader(szSrcFname, System.Text.Encoding.GetEncoding("utf-8"))
            Using sw As New StreamWriter(szDstFname, False, Encoding.GetEncoding("shift-jis"))

                sw.Write(sr.ReadToEnd())
            End Using
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Same as cnvFileUtf8toSJIS with the encodings swapped.
    ''' </summary>
    Function cnvFileSJIStoUtf8(ByVal szSrcFname As String, ByVal szDstFname As String) As Boolean

        Dim ds As DataSet
        ds = New DataSet()

        '出力ファイルが既にあるときは削除
        If Len(Dir(szDstFname)) > 0 Then
            IO.File.Delete(szDstFname)
        End If

        Using sr As New StreamReader(szSrcFname, System.Text.Encoding.GetEncoding("shift-jis"))
            Using sw As New StreamWriter(szDstFname, False, Encoding.GetEncoding("utf-8"))

                sw.Write(sr.ReadToEnd())
            End Using
        End Using

        Return True
    End Function

End Module
