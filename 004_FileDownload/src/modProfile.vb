' A second INI reader and writer like the ones in ModIniFile. This version reads with
' File.OpenText, so the file is decoded as UTF-8, and it exposes the string and Boolean readers
' publicly. The reader stops at the first match and leaves the output unchanged when nothing is
' found; the writer replaces the whole file.
Option Explicit On
Imports System.IO

Module ModProfile

    Public Function GetPrivateProfileBool(szSection As String, szKey As String, bDef As Boolean, szIniFname As String) As Boolean
        Dim sValue As String = ""


        GetPrivateProfileString(szSection, szKey, sValue, szIniFname)
        ' Only the exact, case-sensitive text True or False is accepted; an empty or other value
        ' returns bDef.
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
        ' Non-numeric text, including a missing key, yields iDef.
        If IsNumeric(sValue) Then
            Return CInt(sValue)
        End If

        Return iDef

    End Function

    Public Sub GetPrivateProfileString(szSection As String, szKey As String, ByRef szRet As String, szIniFname As String)
        Dim ioSr As StreamReader

        Dim line As String
        Dim i As Long
        Dim szSectionFind As String

        ioSr = File.OpenText(szIniFname)

        Do
            line = ioSr.ReadLine()
            If line Is Nothing Then
                Exit Do
            End If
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
                        ' Only a line that begins with the key matches, and the value is
                        ' everything after its first =.
                        If i = 1 Then
                            i = InStr(line, "=")
                            If i <= 0 Then
                                Continue Do
                            End If
                            szRet = Right(line, Len(line) - i)

                            ' On a match the reader is closed here and the Sub exits, so no
                            ' further lines are scanned.
                            ioSr.Close()
                            Exit Sub
                        End If

                        line = ioSr.ReadLine()
                        If line Is Nothing Then
                            Exit Do
                        End If

                        ' Any line containing [ stops the search, as it is taken to be the next
                        ' section.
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


    Public Sub WritePrivateProfileString(szSection As String, szKey As String, szVal As String, szIniFname As String)
        Dim sw As StreamWriter

        ' Replaces the whole file with a single section and key.
        sw = New StreamWriter(szIniFname)
        Try
            sw.WriteLine("[" & szSection & "]")
            sw.WriteLine(szKey & "=" & szVal)
        Finally
            sw.Close()
        End Try


    End Sub


End Module
