' Takes the product type from the first argument, loads the settings file, then runs the single
' command named by its Cmd value.
Option Explicit On
Module ModMain

    <STAThread>
    Public Sub Main(CmdArgs() As String)
        ' At least one argument is required; with an empty array this index throws.
        ModVariable.szgProductType = CmdArgs(0)

        ' Must run before the Select so that szgCmd and the zip and file paths are filled.
        ReadKKExOutIniFile()

        ' End after each command stops the process, so frmMain opens only when Cmd matches no
        ' case, including when the settings file is absent.
        Select Case ModVariable.szgCmd
            Case "DownloladExtractZip"
                Dim F As New frmMainZipDownload()
                F.ShowDialog()
                End
            Case "MakeZip"
                makeZip(ModVariable.szgZipSrcFolder, ModVariable.szgZipFname, ModVariable.szgMsg)
                End
            Case "ExtractZip"
                extractZip(ModVariable.szgZipFname, ModVariable.szgZipDstFolder, ModVariable.bgZipDelDstFolder, ModVariable.szgMsg)
                End
            Case "ExistFileInZip"
                If Not existFileInZipFile(ModVariable.szgZipFname, ModVariable.szgNeedExcelFname) Then
                    SaveIniFile(False)
                Else
                    SaveIniFile(True)
                End If
                End
            Case "DeleteFileInFolder"
                ModFolder.DeleteFileInFolder(ModVariable.szgZipDstFolder)
                End
            Case "cnvTextFileToSJIS"
                cnvFileUtf8toSJIS()
                End
            Case "cnvTextFileToUTF8"
                cnvFileSJIStoUtf8()
                End
        End Select

        Application.DoEvents()

        Dim M As New frmMain()
        M.ShowDialog()

    End Sub


End Module
