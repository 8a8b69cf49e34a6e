Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Xunit

Public Class KcxTests

    <Fact>
    Public Sub KcxFilePacksAFolderAndUnpacksItBack()
        Dim c As New Caller()
        Dim szTool As String = Path.Combine(c.Home, "tool")
        Directory.CreateDirectory(Path.Combine(szTool, "sub"))
        File.WriteAllText(Path.Combine(szTool, "dataSJIS.txt"), "工事経歴 一覧", Encoding.GetEncoding("Shift_JIS"))
        Dim bin() As Byte = {0, 1, 2, 255, 254}
        File.WriteAllBytes(Path.Combine(szTool, "sub", "b.bin"), bin)
        Dim szKcx As String = Path.Combine(c.Home, "a.kcx")

        c.Run("Sheet=makeKcxFile", "szExcelSrcFname=" & szTool, "ExcelDstFname=" & szKcx)
        Dim kcx() As Byte = File.ReadAllBytes(szKcx)
        Assert.Equal("KCX00PK", Encoding.ASCII.GetString(kcx, 0, 7))
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(New MemoryStream(kcx, 5, kcx.Length - 5))
            Assert.Equal({"contents.enc"}, zip.EntryFileNames.ToArray())
        End Using
        Assert.Empty(Directory.GetFiles(szTool, "*", SearchOption.AllDirectories))

        c.Run("Sheet=extractKcxFile", "szExcelSrcFname=" & szTool, "ExcelDstFname=" & szKcx)
        Assert.Equal("工事経歴 一覧", File.ReadAllText(Path.Combine(szTool, "dataSJIS.txt"), Encoding.GetEncoding("Shift_JIS")))
        Assert.Equal(bin, File.ReadAllBytes(Path.Combine(szTool, "sub", "b.bin")))
        Assert.Equal(2, Directory.GetFiles(szTool, "*", SearchOption.AllDirectories).Length)
    End Sub

    <Fact>
    Public Sub TextFilesInFoldersNamedSjisOrUtfStayInTheirFolder()
        Dim c As New Caller()
        Dim szTool As String = Path.Combine(c.Home, "tool")
        For Each szSub As String In {"SJIS", "UTF"}
            Directory.CreateDirectory(Path.Combine(szTool, szSub))
            File.WriteAllText(Path.Combine(szTool, szSub, "dataSJIS.txt"), szSub & " 工事経歴", Encoding.GetEncoding("Shift_JIS"))
        Next
        Dim szKcx As String = Path.Combine(c.Home, "a.kcx")

        c.RunHere(Sub() ObdeTia.ModKcxExport.makeKcxFile(szTool, szKcx))
        c.RunHere(Sub() ObdeTia.ModKcxImport.extractKcxFile(szKcx, szTool))
        For Each szSub As String In {"SJIS", "UTF"}
            Assert.Equal({Path.Combine(szTool, szSub, "dataSJIS.txt")}, Directory.GetFiles(Path.Combine(szTool, szSub)))
            Assert.Equal(szSub & " 工事経歴", File.ReadAllText(Path.Combine(szTool, szSub, "dataSJIS.txt"), Encoding.GetEncoding("Shift_JIS")))
        Next
    End Sub

    <Fact>
    Public Sub FileWithoutTheKcxHeaderIsRefused()
        Dim c As New Caller()
        Dim szDst As String = Path.Combine(c.Home, "tool")
        Directory.CreateDirectory(szDst)
        File.WriteAllText(Path.Combine(szDst, "keep.txt"), "x")
        Dim szBad As String = Path.Combine(c.Home, "bad.kcx")
        File.WriteAllText(szBad, "KCX01PK....")
        Dim bResult As Boolean = True
        Dim messages = c.RunHere(Sub() bResult = ObdeTia.ModKcxImport.extractKcxFile(szBad, szDst))
        Assert.False(bResult)
        Assert.Equal({"このファイルは、正しいKCXファイル形式ではありません。"}, messages)
        Assert.Equal({Path.Combine(szDst, "keep.txt")}, Directory.GetFiles(szDst))
    End Sub

    <Fact>
    Public Sub EncodeAndDecodeRoundTripWithAes128Cbc()
        Dim c As New Caller()
        Dim plain(4999) As Byte
        Call New Random(5).NextBytes(plain)
        Dim szOrg As String = Path.Combine(c.Home, "a.bin")
        File.WriteAllBytes(szOrg, plain)

        c.Run("Sheet=Encode", "szExcelSrcFname=" & szOrg, "ExcelDstFname=" & szOrg & ".enc")
        Dim enc() As Byte = File.ReadAllBytes(szOrg & ".enc")
        ' The format others read: AES-128, CBC, PKCS7 with the program's key and IV.
        Using aes As Aes = Aes.Create()
            aes.Key = Encoding.UTF8.GetBytes("YOUR_AES_KEY_16B")
            aes.IV = Encoding.UTF8.GetBytes("YOUR_AES_IV_16CH")
            Assert.Equal(plain, aes.CreateDecryptor().TransformFinalBlock(enc, 0, enc.Length))
        End Using

        c.Run("Sheet=Decode", "szExcelSrcFname=" & szOrg & ".enc", "ExcelDstFname=" & szOrg & ".dec")
        Assert.Equal(plain, File.ReadAllBytes(szOrg & ".dec"))
    End Sub

End Class
