''' <summary>
''' Writes the 常勤役員等経営業務の管理責任者等証明書 XML from SinPage.txt, with one element per line in a fixed
''' sequence of 37 fields under a single repetition element. Two Try blocks manage the lifetimes of
''' the reader and the writer. The first guards only writer creation, so the second can assume xw is
''' set. The remaining helpers write office records, each with paired qualification and work-type
''' values, from a row reader.
''' </summary>
Module ModXmlKyokaKeieiKanriShomeisho

    Public Function makeKyokaKeieiKanriSekininshaShomeishoXmlFile() As Boolean
        '作成するファイル名称を取得する
        Dim wStrPreFnameSinPage1 As String = ""

        '作成するXMLファイル名称を取得する
        Dim wFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(wFolder)
        wStrPreFnameSinPage1 = wFolder & "SinPage.txt"
        Dim wFnameXml As String = ModMain.szgXmlFname

        'テキストファイルを開く（１面部分、申請内容に応じて増える行）
        Dim srPage1 As New System.IO.StreamReader(wStrPreFnameSinPage1, System.Text.Encoding.GetEncoding("shift_jis"))


        'XMLライターオブジェクトの生成
        Dim settings As New System.Xml.XmlWriterSettings
        settings.Encoding = System.Text.Encoding.UTF8
        settings.Indent = True
        settings.IndentChars = ("" & vbTab)
        settings.NewLineOnAttributes = True
        settings.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing
        Try
            ' If the output cannot be created, the reader that is already open is closed here and
            ' the exception is rethrown. Without this, the reader would stay open, because the
            ' second Try has not yet started.
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)
        Catch
            'テキストファイルを閉じる
            srPage1.Close()
            Throw
        End Try

        ' From here on xw is known not to be Nothing, which is why the Finally closes it without a
        ' check.
        Try
            'ヘッダ情報
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("常勤役員等経営業務の管理責任者等証明書")

            xw.WriteStartElement("常勤役員等経営業務の管理責任者等証明書繰り返し")

            ' SinPage.txt must provide these 37 lines in exactly this order; lines after the 37th
            ' are not read.
            itemExp(xw, srPage1, "第7条第1号イ1")
            itemExp(xw, srPage1, "第7条第1号イ2")
            itemExp(xw, srPage1, "第7条第1号イ3")
            itemExp(xw, srPage1, "役職名等")
            itemExp(xw, srPage1, "経験年数_自1")
            itemExp(xw, srPage1, "経験年数_至1")
            itemExp(xw, srPage1, "経験年数1")
            itemExp(xw, srPage1, "経験月数1")
            itemExp(xw, srPage1, "経験年数_自2")
            itemExp(xw, srPage1, "経験年数_至2")
            itemExp(xw, srPage1, "経験年数2")
            itemExp(xw, srPage1, "経験月数2")
            itemExp(xw, srPage1, "証明者と被証明者との関係")
            itemExp(xw, srPage1, "備考")
            itemExp(xw, srPage1, "作成年月日1")
            itemExp(xw, srPage1, "証明者1")
            itemExp(xw, srPage1, "証明者2")
            itemExp(xw, srPage1, "証明者3")
            itemExp(xw, srPage1, "許可申請者の種類")
            itemExp(xw, srPage1, "作成年月日2")
            itemExp(xw, srPage1, "申請先届出先")
            itemExp(xw, srPage1, "申請者届出者1")
            itemExp(xw, srPage1, "申請者届出者2")
            itemExp(xw, srPage1, "申請者届出者3")
            itemExp(xw, srPage1, "申請又は届出の区分")
            itemExp(xw, srPage1, "変更の年月日")
            itemExp(xw, srPage1, "大臣知事コード")
            itemExp(xw, srPage1, "般特区分")
            itemExp(xw, srPage1, "許可年度")
            itemExp(xw, srPage1, "許可番号")
            itemExp(xw, srPage1, "許可年月日")
            itemExp(xw, srPage1, "氏名のフリガナ")
            itemExp(xw, srPage1, "氏名")
            itemExp(xw, srPage1, "生年月日")
            itemExp(xw, srPage1, "住所")
            itemExp(xw, srPage1, "氏名変更前")
            itemExp(xw, srPage1, "生年月日変更前")

            '終了
            xw.WriteEndElement()

            '終了
            xw.WriteEndElement()
            ' Closes the certificate element and then the 申請書 root; the repetition element was
            ' already closed just above.
            xw.WriteEndElement()

            xw.Flush()
            ' The Finally runs before this value is returned. A failure anywhere above propagates
            ' as an exception, so the function never returns False.
            Return True
        Finally
            'ファイルライタを閉じる
            xw.Close()
            'テキストファイルを閉じる
            srPage1.Close()
        End Try

    End Function

    '要素゛の内容を出力する
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srPage As System.IO.StreamReader _
                                         , szCntName As String) As Boolean
        Dim wStrRowText As String = ""
        ' Each call reads one line, and the element text is everything between the first and
        ' second commas.
        wStrRowText = srPage.ReadLine.Split(",")(1)
        xw.WriteElementString(szCntName, wStrRowText)

        Return True
    End Function

    '行内容テキストを読込み、XMLとして出力する
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter _
                                     , ByRef srRow As System.IO.StreamReader) As Boolean
        '空要素ならばすぐ抜ける
        If srRow.Peek() <= -1 Then
            ' An exhausted reader produces no output.
            Return True
        End If

        ' A record spans four lines: three single values, then one line holding all the
        ' qualification and work-type pairs.
        itemExp(xw, srRow, "営業所の名称")
        itemExp(xw, srRow, "フリガナ")
        itemExp(xw, srRow, "専任の技術者の氏名")
        xw.WriteStartElement("有資格区分建設工事の種類")
        itemExpSikakuGyoshu(xw, srRow)
        xw.WriteEndElement()

        Return True
    End Function


    '建設許可申請用、 有資格区分、建設工事の種類の8行を出力する
    Private Function itemExpSikakuGyoshu(ByRef xw As System.Xml.XmlWriter _
                           , ByRef srPage As System.IO.StreamReader) As Boolean
        Dim wStrRowText As String = ""
        Dim wArrText() As String
        ' Up to eight value pairs are taken from this one line, starting at field 1.
        wArrText = srPage.ReadLine.Split(",")

        For i = 0 To 7
            'データ格納範囲を超える場合
            If (i * 2 + 1 + 1) >= wArrText.Length Then
                ' The loop exits once index i*2+2 falls past the end. A line of 17 or more fields
                ' gives all eight pairs. A line of 6 fields gives two pairs (fields 1-2 and 3-4),
                ' and field 5 on its own is dropped.
                Exit For
            End If

            xw.WriteStartElement("有資格区分建設工事の種類繰り返し")

            wStrRowText = wArrText(i * 2 + 1)
            xw.WriteElementString("有資格区分", wStrRowText)

            wStrRowText = wArrText(i * 2 + 1 + 1)
            xw.WriteElementString("建設工事の種類", wStrRowText)

            xw.WriteEndElement()
        Next

        Return True
    End Function
End Module
