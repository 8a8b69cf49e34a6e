' Checks by plain substring search that a generated XML file has the expected line layout: the
' root tag on line two, the section tag on line three, a later line holding the section closing
' tag, and the root closing tag on the line right after it.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml.XPath

Module ModXmlReader
    Public Function checkXmlContent(ByVal szFname As String, ByVal szEl1 As String, ByVal szEl2 As String) As Boolean
        'XMLファイルの内容をチェックする
        Dim reader As New StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))
        ' The first line is the XML declaration; the opening tags are on the next two lines.
        reader.ReadLine()

        If InStr(reader.ReadLine, "<" & szEl1 & ">", CompareMethod.Binary) = 0 Then
            reader.Close()
            Return False
        End If

        If InStr(reader.ReadLine, "<" & szEl2 & ">", CompareMethod.Binary) = 0 Then
            reader.Close()
            Return False
        End If

        Dim nCount As Integer = 2
        While reader.Peek > -1
            nCount += 1
            If InStr(reader.ReadLine, "</" & szEl2 & ">", CompareMethod.Binary) > 0 Then
                'もう一つ読んでみる
                Exit While
            End If
        End While
        ' If the section closing tag is on the last line, or is never found, no line follows it
        ' and the check fails.
        If reader.Peek = -1 Then
            reader.Close()
            Return False
        End If

        If InStr(reader.ReadLine, "</" & szEl1 & ">", CompareMethod.Binary) > 0 Then
            reader.Close()
            Return True
        Else
            reader.Close()
            Return False
        End If

    End Function

End Module
