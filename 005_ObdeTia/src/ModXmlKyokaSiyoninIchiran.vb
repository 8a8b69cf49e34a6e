' Produces the list of 建設業施行令第3条 employees by business office. SinPage.txt supplies the creation
' date and the 該当なし value, and SinRow.txt supplies four lines per office entry, both read as
' Shift-JIS "name,value" lines. The outer loop calls pageExport while SinPage.txt still has data,
' and pageExport reads SinRow.txt through to its end on each call.
Option Strict On
Option Explicit On
Module ModXmlKyokaSiyoninIchiran
    Public Function makeKyokaSiyoninIchiranXmlFile() As Boolean
        Dim szTmpFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szTmpFolder)
        Dim szPageFpath As String = szTmpFolder & "SinPage.txt"
        Dim szRowFpath As String = szTmpFolder & "SinRow.txt"

        Dim szOutFpath = szgXmlFname

        Dim srPage As System.IO.StreamReader = Nothing
        Dim srRow As System.IO.StreamReader = Nothing

        Dim xwSetting As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            srPage = New System.IO.StreamReader(szPageFpath, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow = New System.IO.StreamReader(szRowFpath, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(szOutFpath, xwSetting)

            xw.WriteStartElement("申請書")
            xw.WriteStartElement("建設業施行令第3条に規定する使用人の一覧表")

            ' Each pass consumes two SinPage.txt lines. SinRow.txt is fully read during the first
            ' pass, so a SinPage.txt with more lines yields further passes whose 営業所 elements are
            ' empty.
            While srPage.Peek() > -1
                pageExport(xw, srPage, srRow)
            End While

            xw.WriteEndElement()
            xw.WriteEndElement()


            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try

        ' True only when no exception escaped the Try.
        Return True
    End Function

    ''' <summary>
    ''' Writes the two page fields as siblings of 営業所, directly under the list element. It then
    ''' writes one repeat element per four SinRow.txt lines: office name, job title, reading and
    ''' name.
    ''' </summary>
    Private Function pageExport(ByRef xw As System.Xml.XmlWriter, _
                                ByRef srPage As System.IO.StreamReader, _
                                ByRef srRow As System.IO.StreamReader) As Boolean

        getSetContent(xw, srPage, "作成年月日")
        getSetContent(xw, srPage, "該当なし")

        xw.WriteStartElement("営業所")

        While srRow.Peek() > -1
            xw.WriteStartElement("建設業施行令第3条に規定する使用人の一覧表_営業所繰り返し")

            getSetContent(xw, srRow, "営業所の名称")
            getSetContent(xw, srRow, "職名")
            getSetContent(xw, srRow, "フリガナ")
            getSetContent(xw, srRow, "氏名")

            xw.WriteEndElement()

        End While

        xw.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Keeps the text between the first and second commas of the next line, e.g. "key,value,extra"
    ''' gives "value". bWrite False reads the line without writing an element.
    ''' </summary>
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, _
                                   ByVal szCntName As String, Optional ByVal bWrite As Boolean = True) As Boolean
        Dim szReturn As String = ""
        szReturn = srRow.ReadLine().Split(","c)(1)
        If bWrite = True Then
            xw.WriteElementString(szCntName, szReturn)
        End If
        Return True
    End Function

End Module
