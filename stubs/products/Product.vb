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
        File.AppendAllText(Path.Combine(Path.GetTempPath(), "products.log"), szName & " " & String.Join(" ", args) & Environment.NewLine)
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
