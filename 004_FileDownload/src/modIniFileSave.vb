Option Explicit On

Imports System.Runtime.InteropServices


Module ModIniFileSave

    <DllImport("KERNEL32.DLL")>
    Public Function WritePrivateProfileString(lpAppName As [String], lpKeyName As [String], lpString As [String], lpFileName As [String]) As Integer
    End Function

    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileInt(lpAppName As [String], lpKeyName As [String], nDefault As Integer, lpFileName As [String]) As Integer
    End Function

    Public Sub SaveIniFile(bExist As Boolean)
        Dim szSaveIniFile As String

        szSaveIniFile = GetSaveIniFile()

        ' Inside this module the name resolves to the KERNEL32 import, which updates the key in
        ' place. The Boolean is converted to the text True or False.
        WritePrivateProfileString("Env", "ExistFile", bExist, szSaveIniFile)
    End Sub
    Private Function GetSaveIniFile() As String
        Dim szSaveIniFile As String

        szSaveIniFile = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szSaveIniFile)
        szSaveIniFile = szSaveIniFile & "FileDownloadRet.ini"

        Return szSaveIniFile
    End Function
End Module
