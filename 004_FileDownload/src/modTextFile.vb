' Converts a whole text file between UTF-8 and Shift-JIS. The source and destination paths come
' from szgSrcFname and szgDstFname, which ReadKKExOutIniFile fills from the settings file.
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.OleDb


Module ModTextFile
    Public szgSrcFname As String = ""
    Public szgDstFname As String = ""

    Public Function cnvFileUtf8toSJIS() As Boolean
        Dim dsData As DataSet = New DataSet
        ' Dir returns the file name when the file exists, so an existing destination is deleted
        ' before writing.
        If Len(Dir(szgDstFname)) > 0 Then
            File.Delete(szgDstFname)
        End If
        Dim streamReader As StreamReader = New StreamReader(szgSrcFname, Encoding.GetEncoding("utf-8"))
        Dim streamWriter As StreamWriter = New StreamWriter(szgDstFname, False, Encoding.GetEncoding("shift-jis"))
        ' The whole file is read into memory and written in one call. The function returns True
        ' when it finishes, and I/O errors propagate as exceptions.
        streamWriter.Write(streamReader.ReadToEnd())
        streamWriter.Close()
        streamReader.Close()

        Return True
    End Function

    Public Function cnvFileSJIStoUtf8() As Boolean
        Dim dsData As DataSet = New DataSet
        If Len(Dir(szgDstFname)) > 0 Then
            File.Delete(szgDstFname)
        End If
        Dim streamReader As StreamReader = New StreamReader(szgSrcFname, Encoding.GetEncoding("shift-jis"))
        Dim streamWriter As StreamWriter = New StreamWriter(szgDstFname, False, Encoding.GetEncoding("utf-8"))
        streamWriter.Write(streamReader.ReadToEnd())
        streamWriter.Close()
        streamReader.Close()
        Return True
    End Function

    ''' <summary>
    ''' Round-trips the text through Shift-JIS. Characters it cannot encode come back changed, so
    ''' the comparison fails.
    ''' </summary>
    Private Function isSJIS(ByVal str As String) As Boolean
        Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim byteData As Byte() = enc.GetBytes(str)

        If enc.GetString(byteData) = str Then
            Return True
        Else
            Return False
        End If
    End Function


End Module
