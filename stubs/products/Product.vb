' Stand-in for the suite's programs that are not in this repository: Mitumori.exe / MitumoriSuper.exe
' (estimate print and preview), FntCnv.exe (font settings) and, served by the update-server stand-in
' as <Product>.msi, the Windows Installer package. One program copied under each name: it appends
' its own file name and command line to products.log in the temp folder (TMPDIR) and exits 0.
' As FntCnv.exe with MIT,Get / SUP,Get it writes the font files fntHyo<ID>.ini and fntMei<ID>.ini of
' the estimate named in FntCnv.ini where they are missing, from the default set fntHyo.ini /
' fntMei.ini beside it, in Shift_JIS as the ini API keeps them (006 reads them in 設定 and copies them
' on 新規保存); existing files are left as they are, and the fonts in the store are not converted.
Imports System.IO

Module Product

    Function Main(ByVal args() As String) As Integer
        Dim szName As String = Path.GetFileName(System.Reflection.Assembly.GetEntryAssembly().Location)
        Dim szLog As String = Path.Combine(Path.GetTempPath(), "products.log")
        ' Mono's append is not an atomic write, and 006 can start FntCnv.exe while a Mitumori.exe it
        ' started to print still runs: the programs take turns through a lock file that only one of them can create.
        For i As Integer = 1 To 200
            Try
                Using lck As New FileStream(szLog & ".lock", FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
                    File.AppendAllText(szLog, szName & " " & String.Join(" ", args) & Environment.NewLine)
                End Using
                Exit For
            Catch ex As IOException
                Threading.Thread.Sleep(10)
            End Try
        Next
        If szName = "FntCnv.exe" AndAlso args.Length > 0 AndAlso args(0).EndsWith(",Get") Then
            Dim szTemp As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlmeVel", If(args(0).StartsWith("SUP"), "MitumoriSuper", "Mitumori"), "temp")
            For Each szLine As String In File.ReadAllLines(Path.Combine(szTemp, "FntCnv.ini"))
                If szLine.StartsWith("MitIDSrc=") Then
                    Directory.CreateDirectory(Path.Combine(szTemp, "MitMeisai"))
                    For Each szKind As String In {"fntHyo", "fntMei"}
                        Dim szFname As String = Path.Combine(szTemp, "MitMeisai", szKind & szLine.Substring(9).Trim() & ".ini")
                        If Not File.Exists(szFname) Then File.WriteAllText(szFname, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, szKind & ".ini")), System.Text.Encoding.GetEncoding("Shift_JIS"))
                    Next
                End If
            Next
        End If
        Return 0
    End Function

End Module
