''' <summary>
''' Writes the 専任技術者一覧表 XML file. It takes a single 作成年月日 line from SinPage.txt, then one 専任技術者繰り返し
''' per four-line record in SinRow.txt. Each record has three single-value lines followed by one
''' line of up to eight qualification/trade pairs, which itemExpSikakuGyoshu unpacks. All readers
''' and the writer are closed in a Finally, and each one is checked for Nothing because it may never
''' have been opened.
''' </summary>
Module ModXmlKyokaSenninGijyuyushaIchiran
    Public Function makeKyokaSenninGijyutushaIchiranXmlFile() As Boolean
        Dim szTmp As String
        szTmp = GetTmpFolder()
        AppendBackslash(szTmp)
        Dim szPAGE As String
        szPAGE = szTmp & "SinPage.txt"
        Dim szRow As String
        szRow = szTmp & "SinRow.txt"

        Dim fXml As String
        fXml = szgXmlFname
        Dim sr_Page As System.IO.StreamReader
        ' sr_Row is opened inside the Try, so it starts as Nothing for the conditional close in
        ' the Finally.
        Dim sr_Row As System.IO.StreamReader = Nothing

        sr_Page = New System.IO.StreamReader(szPAGE, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xmlWS As System.Xml.XmlWriterSettings
        xmlWS = New System.Xml.XmlWriterSettings()
        xmlWS.Encoding = System.Text.Encoding.UTF8
        xmlWS.Indent = True
        xmlWS.IndentChars = vbTab
        xmlWS.NewLineOnAttributes = True
        xmlWS.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            sr_Row = New System.IO.StreamReader(szRow, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(fXml, xmlWS)
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("専任技術者一覧表")

            ' Only the first line of SinPage.txt is read; any further lines are ignored.
            itemExp(xw, sr_Page, "作成年月日")

            xw.WriteStartElement("専任技術者")

            ' Each sinRowExport call consumes four lines, so a row file whose length is not a
            ' multiple of four fails on the last, incomplete record.
            Do Until sr_Row.Peek() < 0

                '専任技術者繰り返し
                sinRowExport(xw, sr_Row)

            Loop

            ' The three closes match 専任技術者, 専任技術者一覧表 and 申請書.
            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            If sr_Row IsNot Nothing Then sr_Row.Close()
            sr_Page.Close()
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Uses field 1 of one line; a line with no comma raises IndexOutOfRangeException.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean

        Dim szRead As String = ""

        szRead = srPage.ReadLine.Split(CChar(","))(1)

        xw.WriteElementString(szCntName, szRead)

        Return True

    End Function

    ''' <summary>
    ''' The three itemExp lines come first and the pair line is fourth; this order is the record
    ''' layout.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean

        If srRow.Peek() > -1 Then
            ' One 専任技術者繰り返し per record.
            xw.WriteStartElement("専任技術者繰り返し")

            '営業所の名称
            itemExp(xw, srRow, "営業所の名称")
            'フリガナ
            itemExp(xw, srRow, "フリガナ")
            '専任の技術者の氏名
            itemExp(xw, srRow, "専任の技術者の氏名")

            ' The wrapper is written even when the pair line holds no complete pair, leaving it
            ' empty.
            xw.WriteStartElement("有資格区分建設工事の種類")

            '有資格区分建設工事の種類繰り返し
            itemExpSikakuGyoshu(xw, srRow)

            xw.WriteEndElement()

            xw.WriteEndElement()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Field 0 is skipped, and pair i is taken from indexes 2i+1 and 2i+2, so at most eight pairs
    ''' (indexes 1 to 16) are written and any later fields are ignored.
    ''' </summary>
    Private Function itemExpSikakuGyoshu(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader) As Boolean

        Dim szRead As String = ""
        Dim aryStr() As String

        aryStr = srPage.ReadLine.Split(",")

        Dim i As Integer

        '有資格区分1
        '建設工事の種類1
        'から
        '有資格区分8
        '建設工事の種類8
        'まで

        For i = 0 To 7

            ' The loop stops at the first incomplete pair. With 6 fields (indexes 0 to 5), i=0 and
            ' i=1 are written, and i=2 needs index 6, so the loop exits and field 5 is dropped.
            If i * 2 + 1 + 1 >= aryStr.Length Then
                Exit For
            End If

            xw.WriteStartElement("有資格区分建設工事の種類繰り返し")

            szRead = aryStr(i * 2 + 1)
            xw.WriteElementString("有資格区分", szRead)

            szRead = aryStr(i * 2 + 1 + 1)
            xw.WriteElementString("建設工事の種類", szRead)

            xw.WriteEndElement()

        Next

        Return True

    End Function

End Module
