''' <summary>
''' Produces the XML for the practical experience certificate from SinPage.txt and SinRow.txt in the
''' temp folder, both read as Shift_JIS. sinPageExport writes eleven page fields and lets
''' sinRowExport wrap all row records in one 実務経験 element. It then writes three more page fields, so
''' the experience list sits between 使用者の商号又は名称 and the reason field. itemExp uses up one line per
''' element, so the line order in both files matters.
''' </summary>
Module ModXmlKyokaJitumuKeikenShomeisho
    Public Function makeKyokaJitumuKeikenShomeishoXmlFile() As Boolean
        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmpFolder)
        Dim szPageTxiFnam As String = szTmpFolder + "SinPage.txt"
        Dim szRowTxiFnam As String = szTmpFolder + "SinRow.txt"
        Dim szSeikyushoXmlFname As String = ModMain.szgXmlFname

        Dim srPage As New System.IO.StreamReader(szPageTxiFnam, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRow As System.IO.StreamReader = Nothing

        '出力するXMLファイル
        'XmlWriterSettingsインスタンスの生成
        Dim xs As New System.Xml.XmlWriterSettings
        'エンコーディングをUTF-8に設定する
        xs.Encoding = System.Text.Encoding.UTF8
        'インデントするように設定する
        xs.Indent = True
        'インデントに使用する文字列をタブに設定する
        xs.IndentChars = vbTab
        '属性を改行して書き込む
        xs.NewLineOnAttributes = True
        xs.NewLineChars = vbLf
        'XmlWriterインスタンスの作成
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            srRow = New System.IO.StreamReader(szRowTxiFnam, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(szSeikyushoXmlFname, xs)
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("実務経験証明書")

            xw.WriteStartElement("実務経験証明書繰り返し")

            ' With an empty page file, the three wrapper elements are written with no content.
            If srPage.Peek > -1 Then
                'CSVデータ行をXMLに出力する
                sinPageExport(xw, srPage, srRow)
            End If

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.WriteEndElement()

            '確定する
            xw.Flush()
        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            srPage.Close()
        End Try
        Return True
    End Function

    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, szCntName As String) As Boolean
        Dim aryBuf As String = ""
        ' Keeps only the second field of the line, so "x,ABC" gives "ABC"; a line with no comma,
        ' or a read past the end of the file, throws.
        aryBuf = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, aryBuf)
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean

        itemExp(xw, srPage, "建設工事の種類")
        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "証明者1")
        itemExp(xw, srPage, "証明者2")
        itemExp(xw, srPage, "証明者3")
        itemExp(xw, srPage, "被証明者との関係")
        itemExp(xw, srPage, "技術者の氏名")
        itemExp(xw, srPage, "生年月日")
        itemExp(xw, srPage, "使用された期間_自")
        itemExp(xw, srPage, "使用された期間_至")
        itemExp(xw, srPage, "使用者の商号又は名称")

        '行データのループ
        Do While srRow.Peek > -1
            ' sinRowExport reads the whole row file on its first call, so this loop runs at most
            ' once; an empty row file writes no 実務経験 element.
            sinRowExport(xw, srRow)
        Loop

        itemExp(xw, srPage, "使用者の証明を得ることができない場合はその理由")
        itemExp(xw, srPage, "合計_年")
        itemExp(xw, srPage, "合計_月")

        Return True
    End Function

    ''' <summary>
    ''' Each group of four lines becomes one 実務経験繰り返し inside a single 実務経験 wrapper; a final group of
    ''' fewer than four lines throws when itemExp reaches the end of the file.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        xw.WriteStartElement("実務経験")

        Do While srRow.Peek > -1
            xw.WriteStartElement("実務経験繰り返し")
            itemExp(xw, srRow, "職名")
            itemExp(xw, srRow, "実務経験の内容")
            itemExp(xw, srRow, "実務経験年数_自")
            itemExp(xw, srRow, "実務経験年数_至")
            xw.WriteEndElement()
        Loop

        xw.WriteEndElement()
        Return True
    End Function
End Module
