''' <summary>
''' Writes the 専任技術者証明書新規変更 XML file from SinRow.txt. The file is treated as consecutive
''' fixed-length blocks, one per certificate, and sinRowExport turns each block into a
''' 専任技術者証明書新規変更繰り返し element. itemExp writes field 1 of each line under the tag name passed to it.
''' Both the reader and the writer are closed in a Finally, whether or not the export succeeds.
''' </summary>
Module ModXmlKyokaSenninGijyutushaSinki
    Public Function makeKyokaSenninGijyutushaShomeishoSinkiXmlFile() As Boolean
        Dim szTmp As String
        szTmp = GetTmpFolder()
        AppendBackslash(szTmp)
        Dim szfile As String
        szfile = szTmp & "SinRow.txt"
        Dim fXml As String
        fXml = szgXmlFname
        Dim sr_Row As System.IO.StreamReader

        ' The reader is opened before the Try, so if this fails there is nothing to close yet.
        sr_Row = New System.IO.StreamReader(szfile, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xmlWS As System.Xml.XmlWriterSettings
        xmlWS = New System.Xml.XmlWriterSettings()
        xmlWS.Encoding = System.Text.Encoding.UTF8
        xmlWS.Indent = True
        xmlWS.IndentChars = vbTab
        xmlWS.NewLineOnAttributes = True
        xmlWS.NewLineChars = vbLf
        ' The writer starts as Nothing so that the Finally can tell whether XmlWriter.Create
        ' succeeded.
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            xw = System.Xml.XmlWriter.Create(fXml, xmlWS)
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("専任技術者証明書新規変更")

            Do Until sr_Row.Peek() < 0

                '専任技術者証明書新規変更繰り返し
                sinRowExport(xw, sr_Row)

            Loop

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            sr_Row.Close()
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Uses field 1 of the line; field 0 is ignored. A line without a comma raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean

        Dim szRead As String = ""

        szRead = srPage.ReadLine.Split(CChar(","))(1)

        xw.WriteElementString(szCntName, szRead)

        Return True

    End Function

    ''' <summary>
    ''' Writes one certificate. The order of the itemExp calls is the line layout of a block, so
    ''' inserting or moving a call shifts every following field.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean

        ' When the reader is already at end of file, nothing is written and nothing is consumed.
        If srRow.Peek() > -1 Then
            '専任技術者証明書新規変更繰り返し
            xw.WriteStartElement("専任技術者証明書新規変更繰り返し")
            '建設業法第7条第2号
            itemExp(xw, srRow, "建設業法第7条第2号")
            '建設業法第15条第2号
            itemExp(xw, srRow, "建設業法第15条第2号")
            '作成年月日
            itemExp(xw, srRow, "作成年月日")
            '申請先届出先
            itemExp(xw, srRow, "申請先届出先")
            '申請者届出者1
            itemExp(xw, srRow, "申請者届出者1")
            '申請者届出者2
            itemExp(xw, srRow, "申請者届出者2")
            '申請者届出者3
            itemExp(xw, srRow, "申請者届出者3")
            '代理人1
            itemExp(xw, srRow, "代理人1")
            '代理人2
            itemExp(xw, srRow, "代理人2")

            '申請者_①許可を受けている建設業の表示
            '区分
            itemExp(xw, srRow, "区分")
            '大臣知事コード
            itemExp(xw, srRow, "大臣知事コード")
            '般特区分
            itemExp(xw, srRow, "般特区分")
            '許可年度
            itemExp(xw, srRow, "許可年度")
            '許可番号
            itemExp(xw, srRow, "許可番号")

            '許可年月日
            itemExp(xw, srRow, "許可年月日")

            '氏名の読み仮名
            itemExp(xw, srRow, "フリガナ")
            '氏名
            itemExp(xw, srRow, "氏名")
            '生年月日
            itemExp(xw, srRow, "生年月日")

            '今後担当する建設工事の種類
            itemExp(xw, srRow, "今後担当する建設工事の種類")
            '現在担当している建設工事の種類
            itemExp(xw, srRow, "現在担当している建設工事の種類")

            '資格区分・資格番号
            '有資格区分1
            itemExp(xw, srRow, "有資格区分1")
            '資格番号1
            itemExp(xw, srRow, "資格番号1")
            '有資格区分2
            itemExp(xw, srRow, "有資格区分2")
            '資格番号2
            itemExp(xw, srRow, "資格番号2")
            '有資格区分3
            itemExp(xw, srRow, "有資格区分3")
            '資格番号3
            itemExp(xw, srRow, "資格番号3")
            '有資格区分4
            itemExp(xw, srRow, "有資格区分4")
            '資格番号4
            itemExp(xw, srRow, "資格番号4")
            '有資格区分5
            itemExp(xw, srRow, "有資格区分5")
            '資格番号5
            itemExp(xw, srRow, "資格番号5")
            '有資格区分6
            itemExp(xw, srRow, "有資格区分6")
            '資格番号6
            itemExp(xw, srRow, "資格番号6")
            '有資格区分7
            itemExp(xw, srRow, "有資格区分7")
            '資格番号7
            itemExp(xw, srRow, "資格番号7")
            '有資格区分8
            itemExp(xw, srRow, "有資格区分8")
            '資格番号8
            itemExp(xw, srRow, "資格番号8")
            '変更追加又は削除の年月日
            itemExp(xw, srRow, "変更追加又は削除の年月日")
            '営業所の名称旧所属
            itemExp(xw, srRow, "営業所の名称旧所属")
            '専任技術者の住所
            itemExp(xw, srRow, "専任技術者の住所")
            '営業所の名称新所属
            itemExp(xw, srRow, "営業所の名称新所属")

            ' Closes 専任技術者証明書新規変更繰り返し.
            xw.WriteEndElement()

        End If

        Return True

    End Function

End Module
