' Stand-in for the suite's programs that are not in this repository: Mitumori.exe / MitumoriSuper.exe
' (estimate print and preview), FntCnv.exe (font settings) and, served by the update-server stand-in
' as <Product>.msi, the Windows Installer package. One program copied under each name: it appends
' its own file name and command line to products.log in the temp folder (TMPDIR) and exits 0.
Imports System.IO

Module Product

    Function Main(ByVal args() As String) As Integer
        Dim szName As String = Path.GetFileName(System.Reflection.Assembly.GetEntryAssembly().Location)
        File.AppendAllText(Path.Combine(Path.GetTempPath(), "products.log"), szName & " " & String.Join(" ", args) & Environment.NewLine)
        Return 0
    End Function

End Module
