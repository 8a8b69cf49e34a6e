' Writes the 役員等の一覧表 XML file at szgXmlFname from two Shift_JIS text files in the temp folder:
' SinPage.txt supplies the creation date and SinRow.txt holds one officer per line. The writer
' uses UTF-8, tab indentation and LF line breaks. sinPageExport writes the date, then calls
' sinRowExport for every remaining row, and each row becomes one 役員等繰り返し element under 役員等.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml

Module ModXmlKyokaYakuiniChiran
    Public Function makeKyokaYakuinIchiranXmlFile() As Boolean
        '許可申請 - yakuinIchiran XMLデータ作成。
        Dim tmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(tmpFolder)
        Dim sinPageFpath As String = tmpFolder & "SinPage.txt"
        Dim sinRowFpath As String = tmpFolder & "SinRow.txt"

        Dim fname As String = szgXmlFname

        Dim srcPage As New StreamReader(sinPageFpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srcRow As StreamReader = Nothing
        Dim xw As XmlWriter = Nothing

        Try
            srcRow = New StreamReader(sinRowFpath, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim settings As New XmlWriterSettings()
            settings.Encoding = Encoding.UTF8
            settings.Indent = True
            settings.IndentChars = vbTab
            settings.NewLineOnAttributes = True
            settings.NewLineChars = vbLf
            xw = XmlWriter.Create(fname, settings)

            xw.WriteStartElement("申請書")
            xw.WriteStartElement("役員等の一覧表")
            If srcPage.Peek > -1 Then
                sinPageExport(xw, srcPage, srcRow)
            End If
            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.Flush()
        Finally
            If xw IsNot Nothing Then xw.Close()
            If srcRow IsNot Nothing Then srcRow.Close()
            srcPage.Close()
        End Try

        Return True
    End Function

    Private Function sinPageExport(ByRef xw As XmlWriter, ByRef srPage As StreamReader, ByRef srRow As StreamReader) As Boolean
        Dim read As String = ""
        ' The whole first line is written as the date without splitting on commas, unlike the rows
        ' of the row file.
        read = srPage.ReadLine
        xw.WriteElementString("作成年月日", read)
        xw.WriteStartElement("役員等")
        ' Rows are read until the row file ends, so an empty SinRow.txt yields an empty 役員等
        ' element.
        While srRow.Peek > -1
            sinRowExport(xw, srRow)
        End While
        xw.WriteEndElement()
        Return True
    End Function

    Private Function sinRowExport(ByRef xw As XmlWriter, ByRef srRow As StreamReader) As Boolean
        Dim read As String = ""
        Dim sp() As String

        xw.WriteStartElement("役員等繰り返し")
        ' Fields 0 and 1 of a row are not used. A row needs at least six comma fields, or the
        ' indexing below throws.
        sp = srRow.ReadLine.Split(","c)
        read = sp(2)
        ' An over-length value only triggers an information box and is still written in full, so a
        ' 300-character reading is both reported and output.
        If read.Length > 255 Then
            MsgBox("フリガナ「" & read & "」が255文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("フリガナ", read)
        read = sp(3)
        If read.Length > 255 Then
            MsgBox("氏名「" & read & "」が255文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("氏名", read)
        read = sp(4)
        If read.Length > 255 Then
            MsgBox("役名等「" & read & "」が255文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("役名等", read)
        read = sp(5)
        xw.WriteElementString("常勤非常勤の別", read)

        xw.WriteEndElement()
        Return True
    End Function
End Module
