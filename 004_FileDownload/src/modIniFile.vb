' Reads the settings file ExOutDownLoadFile.ini from the temporary folder into the shared globals
' that ModMain acts on, using a small INI reader that decodes the file as Shift-JIS and reopens it
' for every key. The Boolean and Integer readers call the string reader and fall back to a default
' when the key is missing or its text does not parse. One writer replaces the whole file with a
' single section and key; the other appends a bare key line and depends on a header already being
' there.
Option Explicit On
Imports System.IO
Imports System.Text

Module ModIniFile

    Public Sub ReadKKExOutIniFile()
        Dim szExOutFullPath As String

        szExOutFullPath = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szExOutFullPath)
        szExOutFullPath = szExOutFullPath & "ExOutDownLoadFile.ini"
        ' A missing file is not an error. The early return leaves every global at its declared
        ' default, so szgCmd stays empty and ModMain shows the main form.
        If Not File.Exists(szExOutFullPath) Then
            Return
        End If

        GetPrivateProfileString("Env", "Cmd", szgCmd, szExOutFullPath)

        ' Zipコマンド用
        GetPrivateProfileString("Env", "ZipFname", szgZipFname, szExOutFullPath)
        GetPrivateProfileString("Env", "ZipSrcFolder", szgZipSrcFolder, szExOutFullPath)
        GetPrivateProfileString("Env", "ZipDstFolder", szgZipDstFolder, szExOutFullPath)
        ' Only the exact text True or False changes the flag; anything else, including a missing
        ' key, keeps False.
        bgZipDelDstFolder = GetPrivateProfileBool("Env", "ZipDelDstFolder", False, szExOutFullPath)
        GetPrivateProfileString("Env", "Msg", szgMsg, szExOutFullPath)
        GetPrivateProfileString("Env", "ExcelFolder", szgExcelFolder, szExOutFullPath)
        GetPrivateProfileString("Env", "ExcelFullPathFname", szgExcelFname, szExOutFullPath)
        GetPrivateProfileString("Env", "Url", szgUrl, szExOutFullPath)

        GetPrivateProfileString("Env", "NeedExcelFname", szgNeedExcelFname, szExOutFullPath)

        ' These two keys fill globals declared in ModTextFile, which the encoding converters read.
        GetPrivateProfileString("Env", "srcFname", szgSrcFname, szExOutFullPath)
        GetPrivateProfileString("Env", "dstFname", szgDstFname, szExOutFullPath)
    End Sub

    Private Function GetPrivateProfileBool(szSection As String, szKey As String, bDef As Boolean, szIniFname As String) As Boolean
        Dim sValue As String = ""


        GetPrivateProfileString(szSection, szKey, sValue, szIniFname)
        If sValue = "True" Then
            Return True
        ElseIf sValue = "False" Then
            Return False
        End If
        Return bDef

    End Function


    Private Function GetPrivateProfileInt(szSection As String, szKey As String, iDef As Integer, szIniFname As String) As Integer
        Dim sValue As String = ""

        GetPrivateProfileString(szSection, szKey, sValue, szIniFname)
        If IsNumeric(sValue) Then
            Return CInt(sValue)
        End If

        Return iDef

    End Function

    ''' <summary>
    ''' szRet is left untouched when the section or key is not found, so a caller's existing value
    ''' survives a missing key.
    ''' </summary>
    Private Sub GetPrivateProfileString(szSection As String, szKey As String, ByRef szRet As String, szIniFname As String)
        Dim ioSr As StreamReader

        Dim line As String
        Dim i As Integer
        Dim szSectionFind As String

        ioSr = New System.IO.StreamReader(szIniFname, Encoding.GetEncoding("shift_jis"))


        Do
            line = ioSr.ReadLine()
            If line Is Nothing Then
                Exit Do
            End If
            ' InStr is only a quick filter; the line must then equal [section] exactly, with no
            ' extra spaces.
            i = InStr(line, szSection)
            If i > 0 Then
                szSectionFind = "[" & szSection & "]"
                If StrComp(line, szSectionFind) = 0 Then
                    line = ioSr.ReadLine()
                    If line Is Nothing Then
                        Exit Do
                    End If
                    While True
                        i = InStr(line, szKey)
                        ' The key must start the line, and the first such line wins. A key that is
                        ' a prefix of an earlier one, such as Zip before ZipFname=, also matches.
                        If i = 1 Then
                            i = InStr(line, "=")
                            If i <= 0 Then
                                Continue Do
                            End If
                            ' Takes everything after the first =. For Cmd=MakeZip, i is 4 and Len
                            ' is 11, so Right returns the 7 characters MakeZip.
                            szRet = Right(line, Len(line) - i)

                            Exit Do
                        End If

                        line = ioSr.ReadLine()
                        If line Is Nothing Then
                            Exit Do
                        End If

                        ' Any line containing [ ends the search within the section.
                        i = InStr(line, "[")
                        If i > 0 Then
                            Exit Do
                        End If
                    End While
                End If
            End If
        Loop


        ioSr.Close()
    End Sub


    ''' <summary>
    ''' Overwrites the whole file, so any other sections or keys in it are lost.
    ''' </summary>
    Public Sub WritePrivateProfileString(szSection As String, szKey As String, szVal As String, szIniFname As String)
        Dim sw As StreamWriter

        sw = New StreamWriter(szIniFname)
        Try
            sw.WriteLine("[" & szSection & "]")
            sw.WriteLine(szKey & "=" & szVal)
        Finally
            sw.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Writes no section header, so call it after WritePrivateProfileString to put the key under
    ''' that header.
    ''' </summary>
    Public Sub WritePrivateProfileStringAppend(szSection As String, szKey As String, szVal As String, szIniFname As String)
        Dim sw As StreamWriter

        sw = New StreamWriter(szIniFname, True)
        Try
            sw.WriteLine(szKey & "=" & szVal)
        Finally
            sw.Close()
        End Try
    End Sub

End Module
