' Reads and writes ini files through the kernel32 profile functions. ReadMitMeisaiIniFile loads
' the module-level settings (connection details, IDs, mode flags and label strings) from
' MitMeisai.ini in the temp folder. Other code depends on these values, such as ModFont when it
' writes FntCnv.ini, so the read must come first. SaveInitFileMitID writes the estimate ID to
' MakeLayer.ini. Boolean keys are parsed from exact "True" or "False" text.
Option Strict Off
Option Explicit On
Imports System.Text

Module ModIniFile

    ''' <summary>
    ''' Copies the value into the StringBuilder, cutting it to at most nSize characters including
    ''' the terminator. The returned count is ignored by every caller here.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ' DllImport, not Declare: a Declare copies each ByVal String back after the call, which Mono fails
    ' to do for Japanese text ("Partial byte sequence") once the value is written.
    <Runtime.InteropServices.DllImport("KERNEL32.DLL", CharSet:=Runtime.InteropServices.CharSet.Ansi)>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    End Function
    ''' <summary>
    ''' Returns nDefault when the key is absent or the file does not exist.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''***************************************************************
    ''レイヤinitファイルに見積IDを設定
    ''***************************************************************
    Public Sub SaveInitFileMitID(ByVal iMitID As Integer)
        Dim szIniFname As String = ""
        szIniFname = GetTmpFolder()
        AppendBackslash(szIniFname)
        szIniFname = szIniFname & "MakeLayer.ini"
        WritePrivateProfileString("Env", "MitID", iMitID.ToString, szIniFname)
    End Sub

    Public Sub ReadMitMeisaiIniFile()
        Dim szIniFname As String = GetTmpFolder()
        Dim szTmp As String = ""
        Dim szFld As New StringBuilder
        szFld.Capacity = 256

        AppendBackslash(szIniFname)
        szIniFname = szIniFname & "MitMeisai.ini"

        ' With no file, only igMitID and igOyaMitMeisaiID are reset; every other global keeps its
        ' earlier value.
        If System.IO.File.Exists(szIniFname) = False Then
            igMitID = 0
            igOyaMitMeisaiID = 0
            Exit Sub
        End If

        bgAllUser = GetPrivateProfileBool("Env", "All User", True, szIniFname)
        igMode = GetPrivateProfileInt("Env", "Mode", VB25MITMEISAIMODE_MEISAI, szIniFname)
        bgServer = GetPrivateProfileBool("Env", "Server", True, szIniFname)

        ' One StringBuilder is reused for each read, and every call overwrites it. A key that is
        ' present but empty yields "" rather than the default, so the length check restores
        ' "k_core2008".
        GetPrivateProfileString("Env", "LocalInstance", "k_core2008", szFld, szFld.Capacity, szIniFname)
        szgLocalInstance = szFld.ToString
        If szgLocalInstance.Length = 0 Then
            szgLocalInstance = "k_core2008"
        End If

        GetPrivateProfileString("Env", "RemoteServer", "", szFld, szFld.Capacity, szIniFname)
        szgRemoteServer = szFld.ToString

        GetPrivateProfileString("Env", "RemoteInstance", "k_core2008", szFld, szFld.Capacity, szIniFname)
        szgRemoteInstance = szFld.ToString
        If szgRemoteInstance.Length = 0 Then
            szgRemoteInstance = "k_core2008"
        End If

        GetPrivateProfileString("Env", "Password", "", szFld, szFld.Capacity, szIniFname)
        szgPassword = szFld.ToString

        igMitID = GetPrivateProfileInt("Env", "MitID", 0, szIniFname)
        igOyaMitMeisaiID = GetPrivateProfileInt("Env", "OyaMitMeisaiID", 0, szIniFname)
        bgKikakuTop = GetPrivateProfileBool("Env", "KikakuTop", False, szIniFname)
        bgCopyTankaBiko = GetPrivateProfileBool("Env", "CopyTankaBiko", False, szIniFname)
        igCorpID = GetPrivateProfileInt("Env", "CorpID", 1, szIniFname)
        ' MeishoKikaku is read only in KAISO mode; in other modes igMeishoKikaku keeps its current
        ' value.
        If igMode = VB25MITMEISAIMODE_KAISO Then
            igMeishoKikaku = GetPrivateProfileInt("Env", "MeishoKikaku", 1, szIniFname)
        End If
        GetPrivateProfileString("Env", "MitumoriFolder", "", szFld, szFld.Capacity, szIniFname)
        szgMitumoriFolder = szFld.ToString

        igSelRomuTodoIndex = GetPrivateProfileInt("Env", "SelRomuTodoIndex", 12, szIniFname)
        igSelRomuKoshuIndex = GetPrivateProfileInt("Env", "SelRomuKoshuIndex", 0, szIniFname)
        igID(1) = GetPrivateProfileInt("Env", "BunruiID", 0, szIniFname)
        igID(2) = GetPrivateProfileInt("Env", "BunruiSubID", 0, szIniFname)

        GetPrivateProfileString("Env", "NebikiStr", "", szFld, szFld.Capacity, szIniFname)
        szgNebiki = szFld.ToString

        GetPrivateProfileString("Env", "ShokeiStr", "", szFld, szFld.Capacity, szIniFname)
        szgShokei = szFld.ToString

        GetPrivateProfileString("Env", "ZappiStr", "", szFld, szFld.Capacity, szIniFname)
        szgZappi = szFld.ToString

        GetPrivateProfileString("Env", "RomuhiStr", "", szFld, szFld.Capacity, szIniFname)
        szgRomuhi = szFld.ToString

    End Sub

    ''' <summary>
    ''' Returns the Shift_JIS bytes as hyphen-separated hex, so "AB" gives "41-42".
    ''' </summary>
    Private Function ConvertSjisToHex(ByVal szSjis As String) As String
        Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim sjisByte As Byte() = sjis.GetBytes(szSjis)
        Return BitConverter.ToString(sjisByte)
    End Function

    ''' <summary>
    ''' Reads the key as text and matches it case-sensitively. A missing key, "true" or "1" all
    ''' return bDef.
    ''' </summary>
    Private Function GetPrivateProfileBool(ByVal szSection As String, ByVal szKey As String, ByVal bDef As Boolean, ByVal szIniFname As String) As Boolean
        Dim szTmp As String = ""
        Dim szFld As New StringBuilder
        szFld.Capacity = 256

        GetPrivateProfileString(szSection, szKey, "", szFld, szFld.Capacity, szIniFname)
        szTmp = szFld.ToString

        Select Case szTmp
            Case "True" : GetPrivateProfileBool = True
            Case "False" : GetPrivateProfileBool = False
            Case Else
                GetPrivateProfileBool = bDef
        End Select
    End Function
End Module
