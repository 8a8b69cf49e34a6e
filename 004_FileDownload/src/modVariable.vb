' Process-wide settings shared by every module. szgProductType comes from the command line;
' ReadKKExOutIniFile fills the rest and leaves these defaults when a key is absent.
Option Explicit On
Module ModVariable

    Public bgAllUser As Boolean = True
    Public szgProductType As String = ""
    Public szgExcelFolder As String = ""
    Public szgExcelFname As String = ""
    Public szgUrl As String = ""

    Public szgCmd As String = ""
    Public szgZipFname As String = ""
    Public szgZipSrcFolder As String = ""
    Public szgZipDstFolder As String = ""
    Public bgZipDelDstFolder As Boolean = False
    Public szgMsg As String = ""
    Public szgNeedExcelFname As String = ""


End Module
