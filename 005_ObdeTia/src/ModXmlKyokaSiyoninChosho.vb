' Produces the address and birth-date record for an employee listed under 建設業施行令第3条. Fixed fields
' come from SinPage.txt and repeated award-and-penalty entries from SinRow.txt, both Shift-JIS
' files of "name,value" lines in the temporary folder. Fields are matched to lines by call order
' only. Output goes to szgXmlFname using the writer settings from getXwSetting.
Option Strict On
Option Explicit On
Module ModXmlKyokaSiyoninChosho
    Public Function makeKyokaSiyoninChoshoXmlFile() As Boolean
        Dim szTmpFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szTmpFolder)
        Dim szPageFpath As String = szTmpFolder & "SinPage.txt"
        Dim szRowFpath As String = szTmpFolder & "SinRow.txt"

        Dim szOutFpath = szgXmlFname

        ' Opened outside the Try, so it exists before any other resource, and Finally closes it
        ' unconditionally.
        Dim srPage As System.IO.StreamReader = New System.IO.StreamReader(szPageFpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRow As System.IO.StreamReader = Nothing

        Dim xwSetting As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            srRow = New System.IO.StreamReader(szRowFpath, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(szOutFpath, xwSetting)

            xw.WriteStartElement("申請書")
            xw.WriteStartElement("建設業施行令第3条に規定する使用人の住所生年月日等に関する調書")
            xw.WriteStartElement("建設業施行令第3条に規定する使用人の住所生年月日等に関する調書繰り返し")

            ' Six fields come before the repeated block and two after it, eight SinPage.txt lines
            ' in all, read in exactly this order.
            getSetContent(xw, srPage, "現住所")
            getSetContent(xw, srPage, "氏名")
            getSetContent(xw, srPage, "生年月日")
            getSetContent(xw, srPage, "営業所名")
            getSetContent(xw, srPage, "職名")
            getSetContent(xw, srPage, "賞罰の有無")

            xw.WriteStartElement("賞罰")
            ' Two SinRow.txt lines make one entry. With an empty file the 賞罰 element is written
            ' empty.
            While srRow.Peek() > -1
                xw.WriteStartElement("建設業施行令第3条に規定する使用人の住所生年月日等に関する調書_賞罰繰り返し")
                getSetContent(xw, srRow, "年月日")
                getSetContent(xw, srRow, "賞罰の内容")
                xw.WriteEndElement()
            End While
            xw.WriteEndElement()


            getSetContent(xw, srPage, "作成年月日")
            getSetContent(xw, srPage, "作成者")

            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.WriteEndElement()


            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            srPage.Close()
        End Try
        ' Reached only when no exception escaped the Try, so True means the file was completed.
        Return True

    End Function

    ''' <summary>
    ''' Writes the second comma-separated field of the next line as the element text. Passing bWrite
    ''' as False consumes the line without writing it, which keeps later reads aligned.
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
