''' <summary>
''' Writes the 指導監督的実務経験証明書 XML file from two Shift_JIS work files. sinPageExport reads SinPage.txt
''' in a fixed order: eleven header lines, then three trailing lines. Between the two, it calls
''' sinRowExport, which writes every six-line record of SinRow.txt into 指導監督的実務経験. The whole
''' certificate sits inside a single 指導監督的実務経験証明書繰り返し element.
''' </summary>
Module ModXmlKyokaSidoJitumuKeikenShomeisho
    Public Function makeKyokaSidoJitumuKeikenShomeishoXmlFile() As Boolean
        Dim szTmp As String
        szTmp = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmp)
        Dim szPage As String
        szPage = szTmp & "SinPage.txt"
        Dim szRow As String
        szRow = szTmp & "SinRow.txt"

        Dim fXml As String
        fXml = szgXmlFname
        Dim sr_Page As System.IO.StreamReader
        Dim sr_Row As System.IO.StreamReader = Nothing

        ' The page reader is opened before the Try and closed unconditionally in the Finally; the
        ' row reader and writer are opened inside the Try.
        sr_Page = New System.IO.StreamReader(szPage, System.Text.Encoding.GetEncoding("shift_jis"))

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

            xw.WriteStartElement("指導監督的実務経験証明書")

            ' This wrapper is written even when SinPage.txt is empty, in which case it stays empty
            ' and SinRow.txt is not read.
            xw.WriteStartElement("指導監督的実務経験証明書繰り返し")

            If sr_Page.Peek() > -1 Then

                sinPageExport(xw, sr_Page, sr_Row)

            End If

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

    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean

        Dim szRead As String = ""

        szRead = srPage.ReadLine.Split(",")(1)

        xw.WriteElementString(szCntName, szRead)

        Return True

    End Function

    ''' <summary>
    ''' Consumes 14 lines of srPage: the eleven calls before the row loop and the three after it.
    ''' The element order mirrors the line order, so moving a call reorders the fields it reads.
    ''' </summary>
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean

        '建設工事の種類
        itemExp(xw, srPage, "建設工事の種類")
        '作成年月日
        itemExp(xw, srPage, "作成年月日")
        '証明者1
        itemExp(xw, srPage, "証明者1")
        '証明者2
        itemExp(xw, srPage, "証明者2")
        '証明者3
        itemExp(xw, srPage, "証明者3")
        '被証明者との関係
        itemExp(xw, srPage, "被証明者との関係")
        '技術者の氏名
        itemExp(xw, srPage, "技術者の氏名")
        '生年月日
        itemExp(xw, srPage, "生年月日")

        '使用された期間
        '自
        itemExp(xw, srPage, "使用された期間_自")
        '至
        itemExp(xw, srPage, "使用された期間_至")
        '使用者の商号又は名称
        itemExp(xw, srPage, "使用者の商号又は名称")

        ' sinRowExport itself reads to the end of srRow, so this body runs at most once. For an
        ' empty row file it does not run, and no 指導監督的実務経験 element is written.
        Do Until srRow.Peek() < 0

            '指導監督的実務経験
            sinRowExport(xw, srRow)

        Loop

        '使用者の証明を得ることができない場合はその理由
        itemExp(xw, srPage, "使用者の証明を得ることができない場合はその理由")

        '合計
        '年
        itemExp(xw, srPage, "合計_年")
        '月
        itemExp(xw, srPage, "合計_月")

        Return True

    End Function

    ''' <summary>
    ''' Six lines make one record. Twelve lines give two 指導監督的実務経験繰り返し elements, and a trailing
    ''' incomplete record fails when ReadLine returns Nothing.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean

        xw.WriteStartElement("指導監督的実務経験")

        Do Until srRow.Peek() < 0
            '指導監督的実務経験繰り返し
            xw.WriteStartElement("指導監督的実務経験繰り返し")
            '発注者名
            itemExp(xw, srRow, "発注者名")
            '請負代金の額
            itemExp(xw, srRow, "請負代金の額")
            '職名
            itemExp(xw, srRow, "職名")

            ' 実務経験の内容(品名、型式、台数、寸法、重量、能力等)
            itemExp(xw, srRow, "実務経験の内容")
            '自
            itemExp(xw, srRow, "実務経験年数_自")
            '至
            itemExp(xw, srRow, "実務経験年数_至")

            xw.WriteEndElement()

        Loop

        ' Closes 指導監督的実務経験 only after every record has been read.
        xw.WriteEndElement()

        Return True

    End Function

End Module
