' Builds the XML record of the permit applicant's address, birth date and related details. It
' reads two Shift-JIS text files in the temporary folder: SinPage.txt holds single fields in a
' fixed order, and SinRow.txt holds the repeated award-and-penalty entries. Both files hold
' "name,value" lines, and getSetContent turns each line into one element, so the order of calls
' must match the order of lines. The output goes to the path in szgXmlFname.
Option Strict On
Option Explicit On
Module ModKyokaSinseishaChosho
    ''' <summary>
    ''' Returns True only when every step finishes. An exception from opening a file or reading a
    ''' line propagates after the Finally block closes whatever was opened.
    ''' </summary>
    Public Function makeKyokaSinseishaChoshoXmlFile() As Boolean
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
            xw.WriteStartElement("許可申請者の住所生年月日等に関する調書")
            xw.WriteStartElement("許可申請者の住所生年月日等に関する調書繰り返し")

            ' These six reads and the two after the 賞罰 block consume SinPage.txt line by line, so
            ' adding or reordering a call shifts every later value into the wrong element.
            getSetContent(xw, srPage, "申請者の種類")
            getSetContent(xw, srPage, "現住所")
            getSetContent(xw, srPage, "氏名")
            getSetContent(xw, srPage, "生年月日")
            getSetContent(xw, srPage, "役名等")
            getSetContent(xw, srPage, "賞罰の有無")

            xw.WriteStartElement("賞罰")
            ' Each pass takes two lines from SinRow.txt, a date and then its content. An empty
            ' file yields an empty 賞罰 element.
            While srRow.Peek() > -1
                xw.WriteStartElement("許可申請者の住所生年月日等に関する調書_賞罰繰り返し")
                getSetContent(xw, srRow, "年月日")
                getSetContent(xw, srRow, "賞罰の内容")
                xw.WriteEndElement()
            End While
            xw.WriteEndElement()


            getSetContent(xw, srPage, "作成年月日")
            getSetContent(xw, srPage, "作成者")

            ' Closes the repeat element; the next two calls close the record element and the 申請書
            ' root.
            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.WriteEndElement()


            xw.Flush()
            Return True

        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try

    End Function

    ''' <summary>
    ''' Keeps the text between the first and second commas, e.g. "key,value,extra" gives "value",
    ''' and a line without a comma throws. With bWrite False the line is still consumed but nothing
    ''' is written, which keeps later reads aligned.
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
