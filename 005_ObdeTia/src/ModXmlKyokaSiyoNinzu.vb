' Converts two comma-separated Shift_JIS text files in the temp folder into the 使用人数 XML file at
' szgXmlFname: SinPage.txt holds the page-level values and SinRow.txt holds the per-office rows.
' Both readers advance one line per element in a fixed order. Each line supplies only its second
' comma field as the element value, so the element sequence in pageExport must match the line
' order of the two files.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Module ModXmlKyokaSiyoNinzu
    Public Function makeKyokaSiyoNinzuXmlFile() As Boolean
        Dim tmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(tmpFolder)
        Dim sinPageFpath As String = tmpFolder & "SinPage.txt"
        Dim sinRowFpath As String = tmpFolder & "SinRow.txt"

        Dim fname As String = szgXmlFname

        Dim srcPage As StreamReader = Nothing
        Dim srcRow As StreamReader = Nothing

        Dim settings As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As XmlWriter = Nothing

        Try
            srcPage = New StreamReader(sinPageFpath, System.Text.Encoding.GetEncoding("shift_jis"))
            srcRow = New StreamReader(sinRowFpath, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = XmlWriter.Create(fname, settings)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("使用人数")
            ' Each pass reads one page block: a 作成年月日 line, then the office rows taken from the
            ' row file, then the four total lines.
            While srcPage.Peek > -1
                pageExport(xw, srcPage, srcRow)
            End While
            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.Flush()
        Finally
            ' There is no Catch, so a read or write exception reaches the caller after the streams
            ' are closed, and True is returned only when the whole file has been written.
            If xw IsNot Nothing Then xw.Close()
            If srcRow IsNot Nothing Then srcRow.Close()
            If srcPage IsNot Nothing Then srcPage.Close()
        End Try

        Return True
    End Function

    Private Function pageExport(ByRef xw As XmlWriter, ByRef srPage As StreamReader, ByRef srRow As StreamReader) As Boolean
        getSetContent(xw, srPage, "作成年月日")
        xw.WriteStartElement("営業所")
        While srRow.Peek > -1
            xw.WriteStartElement("使用人数_営業所繰り返し")
            getSetContent(xw, srRow, "営業所の名称")
            getSetContent(xw, srRow, "技術関係使用人_建設業法第7条第2号イロ若しくはハ又は同法第15条第2号イ若しくはハに該当する者")
            getSetContent(xw, srRow, "技術関係使用人_その他の技術関係使用人")
            getSetContent(xw, srRow, "事務関係使用人")
            getSetContent(xw, srRow, "合計")
            xw.WriteEndElement()
        End While
        xw.WriteEndElement()
        getSetContent(xw, srPage, "技術関係使用人_建設業法第7条第2号イロ若しくはハ又は同法第15条第2号イ若しくはハに該当する者_合計")
        getSetContent(xw, srPage, "技術関係使用人_その他の技術関係使用人_合計")
        getSetContent(xw, srPage, "事務関係使用人_合計")
        getSetContent(xw, srPage, "合計_合計")
        Return True
    End Function

    Private Function getSetContent(ByRef xw As XmlWriter, ByRef srRow As StreamReader, ByVal szCntName As String, _
                                                                         Optional ByVal bWrite As Boolean = True) As Boolean
        Dim read As String = ""
        ' Takes the field after the first comma and drops the rest, so "合計,12,x" yields "12". A
        ' line without a comma throws IndexOutOfRangeException.
        read = srRow.ReadLine.Split(","c)(1)
        If bWrite = True Then
            xw.WriteElementString(szCntName, read)
        End If
        Return True
    End Function

End Module
