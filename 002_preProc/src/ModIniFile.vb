''' <summary>
''' Declares kernel32 INI-file functions: the Auto declarations marshal strings in the platform's
''' native character set, while WritePrivateProfileString, lacking Auto, marshals them as ANSI, and
''' GetPrivateProfileString fills a caller-sized StringBuilder.
''' </summary>
Module ModIniFile
    Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Int32
    Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Int32, ByVal lpFileName As String) As Int32

End Module
