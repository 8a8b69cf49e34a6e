''' <summary>
''' Builds the XML for the second page of the change notification from Shift_JIS temp files.
''' SinPage.txt supplies the leading fields, and SinRow.txt supplies one block of ten lines for each
''' branch office. The entry method wraps everything in three nested elements and closes all files
''' in Finally. sinPageExport writes the eight page fields and then repeats sinRowExport until the
''' row file ends. Each itemExp call uses up one line, so the line order must follow the calls.
''' </summary>
Module ModXmlKyokaHenkotodoke2
    Public Function makeKyokaHenkotodoke2MenXmlFile() As Boolean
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
            ' The writer is created inside the Try, so if creation fails, Finally still closes
            ' both readers.
            xw = System.Xml.XmlWriter.Create(szSeikyushoXmlFname, xs)
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("変更届出書第二面")

            xw.WriteStartElement("変更届出書第二面繰り返し")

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
        ' Reached only when no exception occurred; any failure passes to the caller after Finally
        ' closes the files, so whenever the method returns, it returns True.
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean
        itemExp(xw, srPage, "区分")
        itemExp(xw, srPage, "大臣知事コード")
        itemExp(xw, srPage, "般特区分")
        itemExp(xw, srPage, "許可年度")
        itemExp(xw, srPage, "許可番号")
        itemExp(xw, srPage, "許可年月日")
        itemExp(xw, srPage, "主たる営業所_営業しようとする建設業")
        itemExp(xw, srPage, "主たる営業所_変更前")

        ' An empty row file leaves out the 従たる営業所 element entirely rather than writing it empty.
        If srRow.Peek > -1 Then
            xw.WriteStartElement("従たる営業所")
            'CSVデータ行のループ
            Do While srRow.Peek > -1
                sinRowExport(xw, srRow)
            Loop
            xw.WriteEndElement()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses exactly ten row lines per call; if the file ends partway through a block, itemExp reads
    ''' Nothing and throws.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        xw.WriteStartElement("変更届出書第二面_従たる営業所繰り返し")
        itemExp(xw, srRow, "従たる営業所_フリガナ")
        itemExp(xw, srRow, "従たる営業所_従たる営業所の名称")
        itemExp(xw, srRow, "従たる営業所_従たる営業所の所在地市区町村コード")
        itemExp(xw, srRow, "従たる営業所_都道府県名")
        itemExp(xw, srRow, "従たる営業所_市区町村名")
        itemExp(xw, srRow, "従たる営業所_住所")
        itemExp(xw, srRow, "従たる営業所_郵便番号")
        itemExp(xw, srRow, "従たる営業所_電話番号")
        itemExp(xw, srRow, "従たる営業所_営業しようとする建設業")
        itemExp(xw, srRow, "従たる営業所_変更前")
        xw.WriteEndElement()
        Return True
    End Function

    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, szCntName As String) As Boolean
        Dim aryBuf As String = ""
        ' Takes the second comma-separated field, so "x,ABC,y" gives "ABC"; later fields are
        ' dropped, and a value that contains a comma is cut at that comma.
        aryBuf = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, aryBuf)
        Return True
    End Function
End Module
