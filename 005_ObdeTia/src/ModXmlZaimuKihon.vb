''' <summary>
''' Writes the XML file at szgXmlFname with a 申請書 root and one 財務諸表基本設定 element, filled from the
''' temp folder's SinRow.txt read as Shift_JIS. Each of nine fixed setting names takes the second
''' comma field of the next line, so the line order in the file must match the call order in
''' xmlExport.
''' </summary>
Module ModXmlZaimuKihon
    Public Function makeZaimuKihonXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRow.txt"
        Dim xmlFname As String = szgXmlFname

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xws As Xml.XmlWriterSettings = getXwSetting()
        Dim xw As Xml.XmlWriter = Nothing

        ' xw starts as Nothing so the Finally closes it only if Create succeeded, while the reader
        ' is closed in every case.
        Try
            xw = Xml.XmlWriter.Create(xmlFname, xws)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("財務諸表基本設定")

            xmlExport(xw, srRow)

            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.Flush()
        Finally
            If xw IsNot Nothing Then xw.Close()
            srRow.Close()
        End Try
        Return True
    End Function
    Private Function xmlExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        getSetContent(xw, srRow, "会社名")
        getSetContent(xw, srRow, "決算日")

        getSetContent(xw, srRow, "事業年度_自")
        getSetContent(xw, srRow, "事業年度_至")
        getSetContent(xw, srRow, "法人個人")

        getSetContent(xw, srRow, "入力単位")
        getSetContent(xw, srRow, "出力単位")
        getSetContent(xw, srRow, "附属明細表")
        getSetContent(xw, srRow, "端数処理")


        Return True
    End Function
    ''' <summary>
    ''' One line is consumed even when bWrite is False, which keeps later names aligned with their
    ''' lines. A line without a comma makes vals(1) throw. At end of file ReadLine returns Nothing,
    ''' and Split then throws.
    ''' </summary>
    Private Function getSetContent(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, szCntName As String, Optional bWrite As Boolean = True) As Boolean

        Dim szValue As String = ""
        Dim vals() As String = srRow.ReadLine().Split(","c)
        szValue = vals(1)
        If (bWrite) Then
            xw.WriteElementString(szCntName, szValue)
        End If
        Return True
    End Function
End Module
