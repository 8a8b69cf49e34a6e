''' <summary>
''' Converts two Shift_JIS text files in the temp folder into a UTF-8 XML document for the first
''' page of a change notification. SinPage.txt supplies single fields and SinRow.txt supplies the
''' repeated notification rows. The public method opens both readers and the writer, then passes all
''' three to sinPageExport, which reads page lines in a fixed order and calls sinRowExport to read
''' the row file to its end. Every value goes through itemExp, which uses up one line per element,
''' so the line order in each file must match the order of the itemExp calls.
''' </summary>
Module ModXmlKyokaHenkotodoke1
    Public Function makeKyokaHenkotodoke1MenXmlFile() As Boolean
        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmpFolder)
        Dim szPageTxiFnam As String = szTmpFolder + "SinPage.txt"
        Dim szRowTxiFnam As String = szTmpFolder + "SinRow.txt"
        Dim szSeikyushoXmlFname As String = ModMain.szgXmlFname

        ' The page reader is opened before the Try, so a missing SinPage.txt throws before
        ' anything else has been opened.
        Dim srPage As New System.IO.StreamReader(szPageTxiFnam, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRow As System.IO.StreamReader = Nothing
        Dim xw As System.Xml.XmlWriter = Nothing
        Try
        srRow = New System.IO.StreamReader(szRowTxiFnam, System.Text.Encoding.GetEncoding("shift_jis"))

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
        xw = System.Xml.XmlWriter.Create(szSeikyushoXmlFname, xs)

            xw.WriteStartElement("申請書")

            xw.WriteStartElement("変更届出書第一面")
            ' An empty page file still produces the two wrapper elements, with 変更届出書第一面 left
            ' empty.
            If srPage.Peek > -1 Then
                'CSVデータ行をXMLに出力する
                sinPageExport(xw, srPage, srRow)
            End If
            xw.WriteEndElement()

            xw.WriteEndElement()

            '確定する
            xw.Flush()
            ' Returning inside the Try still runs the Finally, so the files are closed on success
            ' and when an exception reaches the caller; False is never returned.
            Return True
        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            srPage.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads 37 page lines: 22 before the row block and 15 after it. The 15 later elements land
    ''' inside 届出の内容届出事項繰り返し, because both elements opened here stay open until the two closing
    ''' calls at the end.
    ''' </summary>
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean

        itemExp(xw, srPage, "申請先")
        itemExp(xw, srPage, "申請者1")
        itemExp(xw, srPage, "申請者2")
        itemExp(xw, srPage, "申請者3")
        itemExp(xw, srPage, "代理人1")
        itemExp(xw, srPage, "代理人2")
        itemExp(xw, srPage, "大臣知事コード")
        itemExp(xw, srPage, "般特区分")
        itemExp(xw, srPage, "許可年度")
        itemExp(xw, srPage, "許可番号")
        itemExp(xw, srPage, "許可年月日")
        itemExp(xw, srPage, "法人番号")

        xw.WriteStartElement("届出の内容届出事項")

        xw.WriteStartElement("届出の内容届出事項繰り返し")
        itemExp(xw, srPage, "届出の内容_1商号又は名称")
        itemExp(xw, srPage, "届出の内容_2営業所の名称所在地又は業種")
        itemExp(xw, srPage, "届出の内容_3資本金額")
        itemExp(xw, srPage, "届出の内容_4役員等の氏名")
        itemExp(xw, srPage, "届出の内容_5個人業者の氏名")
        itemExp(xw, srPage, "届出の内容_6支配人の氏名")
        itemExp(xw, srPage, "届出の内容_7建設業法施行令第3条に規定する使用人")
        itemExp(xw, srPage, "届出の内容_8建設業法第7条第2号に規定する営業所に置かれる専任の技術者")
        itemExp(xw, srPage, "届出の内容_8建設業法第15条第2号に規定する営業所に置かれる専任の技術者")

        itemExp(xw, srPage, "作成年月日")

        xw.WriteStartElement("届出事項")

        '行データのループ
        Do While srRow.Peek > -1
            ' sinRowExport reads to the end of SinRow.txt itself, so this loop makes one pass;
            ' with an empty row file, 届出事項 is written with no children.
            sinRowExport(xw, srRow)
        Loop

        xw.WriteEndElement()

        itemExp(xw, srPage, "商号又は名称のフリガナ")
        itemExp(xw, srPage, "商号又は名称")
        itemExp(xw, srPage, "代表者又は個人の氏名のフリガナ")
        itemExp(xw, srPage, "代表者又は個人の氏名")
        itemExp(xw, srPage, "主たる営業所の所在地市区町村コード")
        itemExp(xw, srPage, "都道府県名")
        itemExp(xw, srPage, "市区町村名")
        itemExp(xw, srPage, "主たる営業所の所在地")
        itemExp(xw, srPage, "郵便番号")
        itemExp(xw, srPage, "電話番号")
        itemExp(xw, srPage, "資本金額又は出資総額")
        itemExp(xw, srPage, "連絡先_所属等")
        itemExp(xw, srPage, "連絡先_氏名")
        itemExp(xw, srPage, "連絡先_電話番号")
        itemExp(xw, srPage, "連絡先_ファックス番号")

        xw.WriteEndElement()
        xw.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Writes one 届出事項繰り返し element for every five row lines until the file ends; if the line count
    ''' is not a multiple of five, itemExp reads past the end and throws.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        Do While srRow.Peek > -1
            xw.WriteStartElement("届出事項繰り返し")
            itemExp(xw, srRow, "届出事項")
            itemExp(xw, srRow, "変更前")
            itemExp(xw, srRow, "変更後")
            itemExp(xw, srRow, "変更年月日")
            itemExp(xw, srRow, "備考")
            xw.WriteEndElement()
        Loop
        Return True
    End Function
    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, szCntName As String) As Boolean
        Dim aryBuf As String = ""
        ' Keeps only the text between the first and second comma, so "key,ABC,x" gives "ABC". A
        ' line without a comma throws IndexOutOfRangeException, and reading past the end gives
        ' Nothing and a NullReferenceException.
        aryBuf = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, aryBuf)
        Return True
    End Function
End Module
