''' <summary>
''' Copies SinRow.txt from a fixed folder, read as Shift_JIS, to szgXmlFname as UTF-8, rewriting
''' every line ending as LF. getSetContent writes one quoted "name","value" line, taking the value
''' from the second comma field of the next input line.
''' </summary>
Module ModCsvKksBunseki
    Public Function makeKksBunsekiCsvFile() As Boolean

        Dim szFname As String
        Dim szFnameOut As String
        Dim srRow As IO.StreamReader
        Dim swXml As IO.StreamWriter
        Dim szLine As String
        Dim b As Boolean

        szFname = "C:\KksBunseki\Xml"
        AppendBackslash(szFname)
        szFname &= "SinRow.txt"

        szFnameOut = szgXmlFname

        srRow = New IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            ' If the writer cannot be created, the reader is closed before the exception is
            ' rethrown.
            swXml = New IO.StreamWriter(szFnameOut, False, System.Text.Encoding.GetEncoding("utf-8"))
        Catch
            srRow.Close()
            Throw
        End Try


        szLine = ""
        Try
            Do While srRow.Peek() > -1
                szLine = srRow.ReadLine()
                swXml.Write(szLine & vbLf)
            Loop
            swXml.Flush()
            b = True
        Finally
            swXml.Close()
            srRow.Close()
        End Try

        Return b
    End Function

    Private Function getSetContent(ByRef sw As IO.StreamWriter, ByRef srRow As IO.StreamReader, szCntName As String) As Boolean
        Dim szCntData As String = ""
        Dim szLine As String = ""
        ' For an input line "x,123" with szCntName "A", the line written is "A","123".
        szCntData = srRow.ReadLine().Split(","c)(1)
        szLine = """" & szCntName & ""","""
        szLine &= szCntData & """"
        sw.Write(szLine & vbLf)
        Return True
    End Function
End Module
