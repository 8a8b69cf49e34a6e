''' <summary>
''' Writes the 所属建設業者団体 XML file from SinRow.txt. shozokudantai reads the file in two-line records,
''' and getSetContent turns field 1 of each line into one element. SinPage.txt is also opened
''' alongside it.
''' </summary>
Module ModXmlKyokaShozokuDantai
    Public Function makeKyokaShozokuDantaiXmlFile() As Boolean
        Dim szTmp As String
        szTmp = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmp)
        Dim szPage As String
        szPage = szTmp & "SinPage.txt"
        Dim szRow As String
        szRow = szTmp & "SinRow.txt"

        Dim fXml As String
        fXml = szgXmlFname
        ' All three handles start as Nothing and are opened inside the Try, so the Finally closes
        ' only those that were actually opened.
        Dim sr_Page As System.IO.StreamReader = Nothing
        Dim sr_Row As System.IO.StreamReader = Nothing
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            sr_Page = New System.IO.StreamReader(szPage, System.Text.Encoding.GetEncoding("shift_jis"))
            sr_Row = New System.IO.StreamReader(szRow, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim xmlWS As System.Xml.XmlWriterSettings
            xmlWS = ModXmlWriter.getXwSetting

            xw = System.Xml.XmlWriter.Create(fXml, xmlWS)

            xw.WriteStartElement("申請書")

            xw.WriteStartElement("所属建設業者団体")

            ' shozokudantai writes a 所属建設業者団体繰り返し element for each record.
            shozokudantai(xw, sr_Row)

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            If sr_Row IsNot Nothing Then sr_Row.Close()
            If sr_Page IsNot Nothing Then sr_Page.Close()
        End Try

        Return True
    End Function

    Private Sub shozokudantai(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader)

        ' Each record is two lines, 団体の名称 then 所属年月日. Six lines give three elements; an odd line
        ' count fails on the final ReadLine, which returns Nothing.
        Do Until srRow.Peek() < 0

            xw.WriteStartElement("所属建設業者団体繰り返し")

            '団体の名称
            getSetContent(xw, srRow, "団体の名称")
            '所属年月日
            getSetContent(xw, srRow, "所属年月日")

            xw.WriteEndElement()

        Loop

    End Sub

    ''' <summary>
    ''' With bWrite False, the line is still consumed but no element is written, which keeps the
    ''' reader aligned with the record layout.
    ''' </summary>
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByVal szCntName As String, Optional ByVal bWrite As Boolean = True) As Boolean

        Dim szRead As String = ""

        ' Uses field 1; a line without a comma raises IndexOutOfRangeException.
        szRead = srRow.ReadLine.Split(",")(1)

        If bWrite = True Then
            xw.WriteElementString(szCntName, szRead)
        End If

        Return True

    End Function

End Module
