''' <summary>
''' Produces the 略歴書 XML from three Shift_JIS files. SinPage.txt holds seven single values,
''' SinRow.txt holds 職歴 entries of three lines each, and SinRow2.txt holds 賞罰 entries of two lines
''' each. Reads from the page file are split around the two list loops, so its lines must be ordered
''' as four personal fields, then 賞罰の有無, then 作成年月日 and 作成者. Each list loop drains its own reader
''' until Peek reports the end of the stream. All three readers and the writer are closed in the
''' Finally, each only if it was opened.
''' </summary>
Module ModXmlKyokaKeieKanriRyakurekisho
    Public Function makeKyokaKeieiKanriSekininshaRyakurekishoXmlFile() As Boolean
        '作成するファイル名称を取得する
        Dim wStrPreFnameSinPage1 As String = ""
        Dim wStrPreFnameSinRow1 As String = ""
        Dim wStrPreFnameSinRow2 As String = ""

        '作成するXMLファイル名称を取得する
        Dim wFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(wFolder)
        wStrPreFnameSinPage1 = wFolder & "SinPage.txt"
        wStrPreFnameSinRow1 = wFolder & "SinRow.txt"
        wStrPreFnameSinRow2 = wFolder & "SinRow2.txt"
        Dim wFnameXml As String = ModMain.szgXmlFname

        Dim srPage1 As System.IO.StreamReader = Nothing
        Dim srRow1 As System.IO.StreamReader = Nothing
        Dim srRow2 As System.IO.StreamReader = Nothing


        'XMLライターオブジェクトの生成
        Dim settings As New System.Xml.XmlWriterSettings
        settings.Encoding = System.Text.Encoding.UTF8
        settings.Indent = True
        settings.IndentChars = ("" & vbTab)
        settings.NewLineOnAttributes = True
        settings.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            'テキストファイルを開く（１面部分、申請内容に応じて増える行）
            srPage1 = New System.IO.StreamReader(wStrPreFnameSinPage1, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow1 = New System.IO.StreamReader(wStrPreFnameSinRow1, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow2 = New System.IO.StreamReader(wStrPreFnameSinRow2, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)

            'ヘッダ情報
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("常勤役員等経営業務の管理責任者等の略歴書")

            xw.WriteStartElement("常勤役員等経営業務の管理責任者等の略歴書繰り返し")

            itemExp(xw, srPage1, "現住所")
            itemExp(xw, srPage1, "氏名")
            itemExp(xw, srPage1, "生年月日")
            itemExp(xw, srPage1, "職名")

            xw.WriteStartElement("職歴")
            ' An empty SinRow.txt still produces an empty 職歴 element.
            While srRow1.Peek() > -1
                sinRowExportShokureki(xw, srRow1)
            End While
            xw.WriteEndElement()


            ' This value is written before the 賞罰 list but does not decide whether the list is
            ' read; that depends only on SinRow2.txt having content.
            itemExp(xw, srPage1, "賞罰の有無")
            xw.WriteStartElement("賞罰")
            While srRow2.Peek() > -1
                sinRowExportShobatu(xw, srRow2)
            End While
            xw.WriteEndElement()

            itemExp(xw, srPage1, "作成年月日")
            itemExp(xw, srPage1, "作成者")

            '終了
            xw.WriteEndElement()


            ' Together with the WriteEndElement above, these close the repetition element, the 略歴書
            ' element and the 申請書 root, in that order.
            xw.WriteEndElement()
            xw.WriteEndElement()

            xw.Flush()
            Return True
        Finally
            'ファイルライタを閉じる
            If xw IsNot Nothing Then xw.Close()
            If srRow2 IsNot Nothing Then srRow2.Close()
            If srRow1 IsNot Nothing Then srRow1.Close()
            'テキストファイルを閉じる
            If srPage1 IsNot Nothing Then srPage1.Close()
        End Try

    End Function

    '要素゛の内容を出力する
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srPage As System.IO.StreamReader _
                                         , szCntName As String) As Boolean
        Dim wStrRowText As String = ""
        ' Takes the second comma-separated field of the next line. Reading past the last line
        ' makes ReadLine return Nothing, and the Split call then throws.
        wStrRowText = srPage.ReadLine.Split(",")(1)
        xw.WriteElementString(szCntName, wStrRowText)

        Return True
    End Function

    '行内容テキストを読込み、XMLとして出力する
    Private Function sinRowExportShokureki(ByRef xw As System.Xml.XmlWriter _
                                     , ByRef srRow As System.IO.StreamReader) As Boolean
        ' One history entry is three consecutive lines of SinRow.txt, wrapped in its own
        ' repetition element.
        xw.WriteStartElement("常勤役員等経営業務の管理責任者等の略歴書_職歴繰り返し")

        itemExp(xw, srRow, "期間_自")
        itemExp(xw, srRow, "期間_至")
        itemExp(xw, srRow, "従事した職務内容")

        '終了
        xw.WriteEndElement()
        Return True
    End Function

    '行内容テキストを読込み、XMLとして出力する
    Private Function sinRowExportShobatu(ByRef xw As System.Xml.XmlWriter _
                                     , ByRef srRow As System.IO.StreamReader) As Boolean
        ' One entry is two consecutive lines of SinRow2.txt.
        xw.WriteStartElement("常勤役員等経営業務の管理責任者等の略歴書_賞罰繰り返し")
        itemExp(xw, srRow, "年月日")
        itemExp(xw, srRow, "賞罰の内容")

        '終了
        xw.WriteEndElement()
        Return True
    End Function


End Module
