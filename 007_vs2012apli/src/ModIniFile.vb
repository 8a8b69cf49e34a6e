' Loads settings from vs2012apli.ini in the product's temp folder into globals that drive the
' command-line run.
Option Strict Off
Option Explicit On

Module ModIniFile
    ' 機能：ｉｎｉファイルを読み込む
    ' 引数：なし
    ' 戻り値：なし
    Public Sub ReadIniFile()
        Dim szTmpIniFullPath As String, szWk As String

        szTmpIniFullPath = GetTmpFolder()
        szWk = ""
        AppendBackslash(szTmpIniFullPath)
        szTmpIniFullPath = szTmpIniFullPath & "vs2012apli.ini"
        ' When the file is absent, szgCmd and the zip path globals are left untouched, so they
        ' keep whatever values they already held.
        If System.IO.File.Exists(szTmpIniFullPath) = False Then    'iniファイルが無い
            Exit Sub
        End If
        'ver 1.4.0.0 ADD START
        GetPrivateProfileString("Env", "Cmd", szgCmd, szTmpIniFullPath)
        GetPrivateProfileString("Env", "ZipFname", szgZipFname, szTmpIniFullPath)
        GetPrivateProfileString("Env", "ZipSrcFolder", szgZipSrcFolder, szTmpIniFullPath)
        GetPrivateProfileString("Env", "ZipDstFolder", szgZipDstFolder, szTmpIniFullPath)
        'ver 1.4.0.0 ADD END
    End Sub
End Module
