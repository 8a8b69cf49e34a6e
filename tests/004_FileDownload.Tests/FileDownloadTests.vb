Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FileDownloadTests

    ''' <summary>
    ''' Shift_JIS is used both for the ini files and for the zip entry names, so Japanese names
    ''' round-trip.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("shift_jis")
    ' A fresh user for each test: its application data (with the product's temp folder) and work files.
    Private ReadOnly szHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' This is the product temp folder that the programs are expected to use when XDG_CONFIG_HOME
    ''' is szHome.
    ''' </summary>
    Private ReadOnly szTemp As String = Path.Combine(szHome, "AlmeVel", "Mitumori", "temp")

    Public Sub New()
        Directory.CreateDirectory(szTemp)
    End Sub

    Private Function Work(ParamArray names() As String) As String
        ' For example, Work("src", "sub") gives szHome/src/sub; the array is built because
        ' Path.Combine takes its parts as one array.
        Return Path.Combine({szHome}.Concat(names).ToArray())
    End Function

    ' Writes the caller's ini in the temp folder, as the product does (Shift_JIS).
    Private Sub WriteIni(szIni As String, lines() As String)
        File.WriteAllText(Path.Combine(szTemp, szIni), String.Join(vbCrLf, lines) & vbCrLf, SJIS)
    End Sub

    ' Writes the ini and starts the exe with the product type, as the product does; returns when it ends.
    Private Sub Run(szExe As String, szIni As String, ParamArray lines() As String)
        ' The section header is added in front of the lines, so Run(..., "Cmd=X") writes the lines
        ' [Env] and Cmd=X.
        WriteIni(szIni, {"[Env]"}.Concat(lines).ToArray())
        Dim szDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' The exe path is quoted, and the product type Mitumori is the only argument.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(szDir, szExe) & """ Mitumori")
        psi.UseShellExecute = False
        psi.WorkingDirectory = szDir
        psi.EnvironmentVariables("HOME") = szHome
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = szHome
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            ' The exe must end before the assertions read its output; if it does not end within a
            ' minute, the test fails.
            Assert.True(p.WaitForExit(60000), szExe & " did not end")
        End Using
    End Sub

    ' Code of this process reads the same user's files.
    Private Sub UseThisProcess()
        ' This sets the same XDG_CONFIG_HOME that Run gives its children, so code running in this
        ' process finds the same temp folder and ini files.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", szHome)
        FileDownload.ModVariable.szgProductType = "Mitumori"
    End Sub

    ' Each entry holds its own name as text.
    Private Shared Sub WriteZip(szZip As String, ParamArray names() As String)
        ' leaveOpen False lets disposing the archive close the file stream, and the Shift_JIS
        ' entry-name encoding keeps the Japanese names.
        Using z As New ZipArchive(File.Create(szZip), ZipArchiveMode.Create, False, SJIS)
            For Each szName As String In names
                ' Because each entry's content is its own full name, an extracted file shows its
                ' source: b.xlsx must contain "forms/b.xlsx".
                Using w As New StreamWriter(z.CreateEntry(szName).Open())
                    w.Write(szName)
                End Using
            Next
        End Using
    End Sub

    Private Shared Function ZipNames(szZip As String) As String()
        Using z As New ZipArchive(File.OpenRead(szZip), ZipArchiveMode.Read, False, SJIS)
            ' Entry names are sorted ordinally; a folder entry, if the archive has one, ends with
            ' a slash, such as "sub/".
            Return z.Entries.Select(Function(e) e.FullName).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
        End Using
    End Function

    Private Shared Function Names(szFolder As String) As String()
        ' The +1 drops the separator after the folder, leaving relative paths such as "d/x.txt";
        ' folders are listed as well as files, and the expected arrays assume '/' as the
        ' separator.
        Return Directory.GetFileSystemEntries(szFolder, "*", SearchOption.AllDirectories).Select(Function(s) s.Substring(szFolder.Length + 1)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub DownloladExtractZipFetchesTheUrlAndExtractsTheNeededOrAllFiles()
        Directory.CreateDirectory(Work("www"))
        WriteZip(Work("www", "帳票.zip"), "forms/a.xlsx", "forms/b.xlsx", "forms/readme.txt")
        UseThisProcess()
        Using server As New ServerRun(Work("www"))
            ' One server serves two passes: with False only NeedExcelFname is expected to be
            ' extracted, and with True every .xlsx is; readme.txt is never extracted.
            For Each bAll As Boolean In {False, True}
                Dim szExcel As String = Work("excel" & bAll)
                Directory.CreateDirectory(szExcel)
                ' Removing the zip left by the first pass makes the File.Exists check prove this
                ' pass downloaded it again; File.Delete does not throw when the file is missing.
                File.Delete(Path.Combine(szTemp, "帳票.zip"))
                ' ModIniFile leaves the reader of a found key open for the finalizer.
                GC.Collect()
                GC.WaitForPendingFinalizers()
                WriteIni("ExOutDownLoadFile.ini", {"[Env]", "Cmd=DownloladExtractZip", "Url=http://127.0.0.1:" & server.Port & "/帳票.zip", "ExcelFolder=" & szExcel, "NeedExcelFname=b.xlsx"})
                ' This loads the ini into the module's variables, which the form is expected to
                ' show, for example the Url in txtUrl.
                FileDownload.ModIniFile.ReadKKExOutIniFile()
                Dim frm As New FileDownload.frmMainZipDownload()
                frm.Show()
                Assert.Equal("http://127.0.0.1:" & server.Port & "/帳票.zip", frm.txtUrl.Text)
                frm.optAll.Checked = bAll
                frm.btnNext.PerformClick()
                Assert.True(frm.IsDisposed)
                Assert.True(File.Exists(Path.Combine(szTemp, "帳票.zip")))
                ' The entries' forms/ folder is dropped on extraction, so forms/b.xlsx lands as
                ' b.xlsx directly in the Excel folder.
                Assert.Equal(If(bAll, {"a.xlsx", "b.xlsx"}, {"b.xlsx"}), Names(szExcel))
                Assert.Equal("forms/b.xlsx", File.ReadAllText(Path.Combine(szExcel, "b.xlsx")))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MakeZipZipsAFolderOrAFileWithShiftJisNames()
        Directory.CreateDirectory(Work("src", "sub"))
        File.WriteAllText(Work("src", "a.txt"), "a")
        File.WriteAllText(Work("src", "sub", "見積.txt"), "b")
        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=MakeZip", "ZipSrcFolder=" & Work("src"), "ZipFname=" & Work("out.zip"), "Msg=")
        ' Paths are stored relative to the source folder, with a separate "sub/" entry for the
        ' subfolder; the Japanese file name survives through Shift_JIS.
        Assert.Equal({"a.txt", "sub/", "sub/見積.txt"}, ZipNames(Work("out.zip")))

        ' ZipSrcFolder may also name a single file; the zip then holds only that file under its
        ' bare name.
        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=MakeZip", "ZipSrcFolder=" & Work("src", "sub", "見積.txt"), "ZipFname=" & Work("one.zip"), "Msg=")
        Assert.Equal({"見積.txt"}, ZipNames(Work("one.zip")))
    End Sub

    <Fact>
    Public Sub ExtractZipOverwritesAndSkipsEntriesLeavingTheFolder()
        ' The entry "../evil.txt" would resolve outside dst.
        WriteZip(Work("in.zip"), "ok.txt", "d/x.txt", "../evil.txt")
        Directory.CreateDirectory(Work("dst"))
        File.WriteAllText(Work("dst", "ok.txt"), "old")
        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=ExtractZip", "ZipFname=" & Work("in.zip"), "ZipDstFolder=" & Work("dst"), "Msg=")
        ' The existing ok.txt is overwritten with the entry's content, "ok.txt".
        Assert.Equal("ok.txt", File.ReadAllText(Work("dst", "ok.txt")))
        Assert.Equal({"d", "d/x.txt", "ok.txt"}, Names(Work("dst")))
        ' evil.txt would have landed in szHome, the parent of dst; it must not be there.
        Assert.False(File.Exists(Work("evil.txt")))
    End Sub

    <Fact>
    Public Sub ExistFileInZipAnswersInFileDownloadRetIni()
        WriteZip(Work("in.zip"), "forms/帳票.xlsx")
        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=ExistFileInZip", "ZipFname=" & Work("in.zip"), "NeedExcelFname=forms/帳票.xlsx")
        ' The answer is written to FileDownloadRet.ini in the temp folder in Shift_JIS, so the
        ' test reads it with that encoding.
        Assert.Contains("ExistFile=True", File.ReadAllText(Path.Combine(szTemp, "FileDownloadRet.ini"), SJIS))
    End Sub

    <Fact>
    Public Sub ExistFileInZipMatchesTheWholeNameExactly()
        WriteZip(Work("in.zip"), "forms/b.xlsx")
        ' Matching uses the whole entry name and is case-sensitive: b.xlsx does not match
        ' forms/b.xlsx, and B.xlsx does not match b.xlsx.
        Assert.False(FileDownload.ModZip.existFileInZipFile(Work("in.zip"), "b.xlsx"))
        Assert.False(FileDownload.ModZip.existFileInZipFile(Work("in.zip"), "forms/B.xlsx"))
    End Sub

    <Fact>
    Public Sub DeleteFileInFolderEmptiesTheFolderReadOnlyOnesToo()
        Directory.CreateDirectory(Work("dst", "s", "t"))
        File.WriteAllText(Work("dst", "f.txt"), "f")
        File.WriteAllText(Work("dst", "s", "t", "g.txt"), "g")
        ' A read-only file two folders deep checks that the command removes it as well; dst itself
        ' must still exist afterwards.
        File.SetAttributes(Work("dst", "s", "t", "g.txt"), FileAttributes.ReadOnly)
        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=DeleteFileInFolder", "ZipDstFolder=" & Work("dst"))
        Assert.True(Directory.Exists(Work("dst")))
        Assert.Empty(Directory.GetFileSystemEntries(Work("dst")))
    End Sub

    <Fact>
    Public Sub ConvertsTextFilesBetweenUtf8AndShiftJis()
        ' The source is written without a BOM.
        File.WriteAllBytes(Work("u8.txt"), Encoding.UTF8.GetBytes("見積書" & vbCrLf))
        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=cnvTextFileToSJIS", "srcFname=" & Work("u8.txt"), "dstFname=" & Work("sj.txt"))
        Assert.Equal(SJIS.GetBytes("見積書" & vbCrLf), File.ReadAllBytes(Work("sj.txt")))

        Run("FileDownload.exe", "ExOutDownLoadFile.ini", "Cmd=cnvTextFileToUTF8", "srcFname=" & Work("sj.txt"), "dstFname=" & Work("u8b.txt"))
        ' The UTF-8 output is expected to begin with the BOM preamble and then the converted
        ' bytes.
        Assert.Equal(Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes("見積書" & vbCrLf)), File.ReadAllBytes(Work("u8b.txt")))
    End Sub

    <Fact>
    Public Sub IniIsReadFromTheExactEnvSectionUpToTheNextBracket()
        UseThisProcess()
        FileDownload.ModVariable.szgCmd = ""
        FileDownload.ModVariable.szgZipFname = "keep"
        ' Only keys inside [Env] count: Cmd under [Env2] and ZipFname under [Other] are ignored,
        ' and values that contain '=', '?' or Japanese text are kept whole.
        WriteIni("ExOutDownLoadFile.ini", {"[Env2]", "Cmd=Wrong", "[Env]", "Url=http://127.0.0.1:1/a.zip?x=1", "Msg=バックアップ", "[Other]", "ZipFname=b.zip"})
        FileDownload.ModIniFile.ReadKKExOutIniFile()
        Assert.Equal("", FileDownload.ModVariable.szgCmd)
        Assert.Equal("http://127.0.0.1:1/a.zip?x=1", FileDownload.ModVariable.szgUrl)
        Assert.Equal("バックアップ", FileDownload.ModVariable.szgMsg)
        ' Keys missing from [Env] leave their variables untouched, so the preset "keep" survives
        ' the read.
        Assert.Equal("keep", FileDownload.ModVariable.szgZipFname)
    End Sub

    <Fact>
    Public Sub FnameFromZipFileDropsOnlyTheFirstFolder()
        Assert.Equal("a.xlsx", FileDownload.ModZip.getFnameFromZipFile("forms/a.xlsx"))
        ' Only the first folder is removed, and a name with no folder comes back unchanged.
        Assert.Equal("sub/a.xlsx", FileDownload.ModZip.getFnameFromZipFile("forms/sub/a.xlsx"))
        Assert.Equal("a.xlsx", FileDownload.ModZip.getFnameFromZipFile("a.xlsx"))
    End Sub

    <Fact>
    Public Sub Vs2012apliMakeZipZipsTheFolder()
        Directory.CreateDirectory(Work("src", "sub"))
        File.WriteAllText(Work("src", "a.bak"), "a")
        File.WriteAllText(Work("src", "sub", "b.bak"), "b")
        Run("vs2012apli.exe", "vs2012apli.ini", "Cmd=MakeZip", "ZipSrcFolder=" & Work("src"), "ZipFname=" & Work("out.zip"))
        Assert.Equal({"a.bak", "sub/", "sub/b.bak"}, ZipNames(Work("out.zip")))
    End Sub

    <Fact>
    Public Sub Vs2012apliExtractZipExtractsIntoTheFolder()
        WriteZip(Work("in.zip"), "a.bak", "sub/b.bak")
        Run("vs2012apli.exe", "vs2012apli.ini", "Cmd=ExtractZip", "ZipFname=" & Work("in.zip"), "ZipDstFolder=" & Work("dst"))
        ' dst is not created beforehand, so extraction is expected to create it.
        Assert.Equal({"a.bak", "sub", "sub/b.bak"}, Names(Work("dst")))
    End Sub

End Class
