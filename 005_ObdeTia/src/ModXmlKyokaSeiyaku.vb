''' <summary>
''' Writes the 申請書 &gt; 誓約書 XML file from the Shift_JIS work file SinPage.txt. sinPageExport reads
''' five lines in a fixed order, and itemExp turns the second comma-separated field of each line
''' into one element.
''' </summary>
Module ModXmlKyokaSeiyaku
    Public Function makeKyokaSeiyakuXmlFile() As Boolean
        Dim szTmp As String
        szTmp = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmp)
        Dim szfile As String
        szfile = szTmp & "SinPage.txt"

        Dim fXml As String
        fXml = szgXmlFname
        Dim sr_Page As System.IO.StreamReader

        ' The reader is opened before the writer. If creating the writer fails, the Catch below
        ' closes the reader and rethrows.
        sr_Page = New System.IO.StreamReader(szfile, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xmlWS As System.Xml.XmlWriterSettings
        xmlWS = New System.Xml.XmlWriterSettings()
        xmlWS.Encoding = System.Text.Encoding.UTF8
        xmlWS.Indent = True
        xmlWS.IndentChars = vbTab
        xmlWS.NewLineOnAttributes = True
        xmlWS.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter
        Try
            xw = System.Xml.XmlWriter.Create(fXml, xmlWS)
        Catch
            sr_Page.Close()
            Throw
        End Try

        Try
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("誓約書")

            ' An empty SinPage.txt gives an 誓約書 element with no children instead of an error.
            If sr_Page.Peek() > -1 Then

                sinPageExport(xw, sr_Page)

            End If

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()

        Finally
            xw.Close()
            sr_Page.Close()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Consumes one line and uses field 1; field 0 is ignored. A line with no comma raises
    ''' IndexOutOfRangeException, and end of file (ReadLine returning Nothing) raises
    ''' NullReferenceException.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean

        Dim szRead As String = ""

        szRead = srPage.ReadLine.Split(",")(1)

        xw.WriteElementString(szCntName, szRead)

        Return True

    End Function

    ''' <summary>
    ''' The element order follows the line order of SinPage.txt, so the file must hold at least
    ''' these five lines in this sequence.
    ''' </summary>
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader) As Boolean

        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "申請先")
        itemExp(xw, srPage, "申請者1")
        itemExp(xw, srPage, "申請者2")
        itemExp(xw, srPage, "申請者3")

        Return True

    End Function

End Module
