''' <summary>
''' Turns the Shift-JIS file SinPage.txt in the temp folder into the XML for the certificate of
''' experience assisting in business management, and writes it to ModMain.szgXmlFname. The public
''' function lays out a fixed tree under 申請書. Each leaf is one call to itemExp, which consumes the
''' next line of the file and writes that line's second comma field under the name passed in. Values
''' are matched to names only by position, so the file must hold the 60 lines these calls read, in
''' the same order. Reordering, adding or removing a call shifts every later value.
''' </summary>
Module ModXmlKykaKeieiKanriChosho
    '許可_経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書
    Public Function makeKyokaKeieiKanriHosaNinteiChoshoXmlFile() As Boolean
        ' The result stays False until the final step. There is no Catch, so any failure reaches
        ' the caller as an exception rather than as a False return.
        makeKyokaKeieiKanriHosaNinteiChoshoXmlFile = False

        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(szTmpFolder)
        Dim szSinPageFname As String = szTmpFolder & "SinPage.txt"

        Dim szOutFname As String = ModMain.szgXmlFname
        ' The reader is opened before the Try, so a missing or unreadable input throws before the
        ' output file is created or replaced.
        Dim srPage As New System.IO.StreamReader(szSinPageFname, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xws As New System.Xml.XmlWriterSettings()
        ' Encoding.UTF8 puts a byte order mark at the start of the output file, while the input is
        ' decoded as Shift-JIS.
        xws.Encoding = System.Text.Encoding.UTF8   'エンコーディング方式の指定
        xws.Indent = True
        xws.IndentChars = vbTab
        ' No attributes are written anywhere in this tree, so only Indent, IndentChars and
        ' NewLineChars shape the layout.
        xws.NewLineOnAttributes = True
        xws.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            ' Create replaces any existing file at this path.
            xw = System.Xml.XmlWriter.Create(szOutFname, xws)

            xw.WriteStartElement("申請書")

            xw.WriteStartElement("経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書")
            'ページ内　行の繰り返し
            ''''''''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書繰り返し")
            ' For example, the line "k,abc,def" yields the element text "abc". The text before the
            ' first comma is never checked against the element name.
            itemExp(xw, srPage, "認定を受ける者の氏名")
            itemExp(xw, srPage, "生年月日")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする法人の名称")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_1新規")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_2許可換え")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_3般特新規")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_4業種追加")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_5経営業務の管理責任者の変更")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_大臣知事コード")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_般特区分")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_許可年度")
            itemExp(xw, srPage, "経営業務の管理責任者になろうとする会社の許可申請の区分等及び許可年月日_許可番号")
            itemExp(xw, srPage, "経営業務の管理責任者となつて許可を受けようとする建設業の種類")
            itemExp(xw, srPage, "認定しようとする経験")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の名称")

            ' Exactly three license rows are always emitted. A row with nothing after the comma
            ' gives an empty element; it is not skipped.
            xw.WriteStartElement("認定しようとする経験を積んだ法人の受けている建設業の許可")
            '''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
            xw.WriteEndElement() 'ページ内　行の繰り返し
            '''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
            xw.WriteEndElement() 'ページ内　行の繰り返し
            '''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
            itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
            xw.WriteEndElement() 'ページ内　行の繰り返し
            '''''''''''''''''''''''''''''''''''
            xw.WriteEndElement()

            itemExp(xw, srPage, "通算年数_年")
            itemExp(xw, srPage, "通算年数_月")

            ' Always three title rows, 9 lines, whether or not they are filled in.
            xw.WriteStartElement("準ずる地位に認定する役職名")
            '''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("準ずる地位に認定する役職名繰り返し")
            itemExp(xw, srPage, "準ずる地位に認定する役職名")
            itemExp(xw, srPage, "年月日_自")
            itemExp(xw, srPage, "年月日_至")
            xw.WriteEndElement() 'ページ内　行の繰り返し
            '''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("準ずる地位に認定する役職名繰り返し")
            itemExp(xw, srPage, "準ずる地位に認定する役職名")
            itemExp(xw, srPage, "年月日_自")
            itemExp(xw, srPage, "年月日_至")
            xw.WriteEndElement() 'ページ内　行の繰り返し
            '''''''''''''''''''''''''''''''''''
            xw.WriteStartElement("準ずる地位に認定する役職名繰り返し")
            itemExp(xw, srPage, "準ずる地位に認定する役職名")
            itemExp(xw, srPage, "年月日_自")
            itemExp(xw, srPage, "年月日_至")
            xw.WriteEndElement() 'ページ内　行の繰り返し
            xw.WriteEndElement()

            itemExp(xw, srPage, "準ずる地位に認定する役職の主な職務内容")
            itemExp(xw, srPage, "認定の基礎とした資料_1組織図")
            itemExp(xw, srPage, "認定の基礎とした資料_1その他")
            itemExp(xw, srPage, "認定の基礎とした資料_2業務分掌規程")
            itemExp(xw, srPage, "認定の基礎とした資料_2稟議書")
            itemExp(xw, srPage, "認定の基礎とした資料_2その他")
            itemExp(xw, srPage, "認定の基礎とした資料_3定款")
            itemExp(xw, srPage, "認定の基礎とした資料_3執行役員規定")
            itemExp(xw, srPage, "認定の基礎とした資料_3執行役員職務分掌規程")
            itemExp(xw, srPage, "認定の基礎とした資料_3取締役会規則")
            itemExp(xw, srPage, "認定の基礎とした資料_3取締役就業規則")
            itemExp(xw, srPage, "認定の基礎とした資料_3取締役会の議事録")
            itemExp(xw, srPage, "認定の基礎とした資料_3その他")
            itemExp(xw, srPage, "認定の基礎とした資料_4人事発令書")
            itemExp(xw, srPage, "認定の基礎とした資料_4その他")
            itemExp(xw, srPage, "備考")

            ' Closes the repetition element and then the certificate element. The next end closes
            ' 申請書, so every start above needs exactly one end.
            xw.WriteEndElement()
            xw.WriteEndElement()

            xw.WriteEndElement()
            ' Flushing before the result is set means True is only reached once every element has
            ' been handed to the writer.
            xw.Flush()
            makeKyokaKeieiKanriHosaNinteiChoshoXmlFile = True

        Finally
            ' The writer and the reader are closed even when a short line throws midway. In that
            ' case the XML file is left incomplete.
            If xw IsNot Nothing Then xw.Close()
            srPage.Close()
        End Try

    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' XMLライターをページ分、出力する。
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader,
                             ByVal szCntName As String) As Boolean
        ' Reads one line from srPage and writes its second comma-separated field as an element
        ' named szCntName. Each call advances the shared reader by exactly one line, which is what
        ' ties every name to its line position.
        Dim szRecLine As String = ""
        Dim vtItems() As String = {}
        Dim szCntVal As String = ""

        ' At end of file ReadLine returns Nothing, and the Split below then throws a
        ' NullReferenceException, so a file with too few lines fails partway.
        szRecLine = srPage.ReadLine
        ' The line is split on every comma, so "a,b,c" gives "b" and a value that contains a comma
        ' is cut there. A line with no comma has only element 0, so vtItems(1) throws
        ' IndexOutOfRangeException.
        vtItems = szRecLine.Split(CChar(","))
        szCntVal = vtItems(1)
        ' WriteElementString escapes characters such as & and <, so the value needs no escaping
        ' beforehand. An empty field still produces an element.
        xw.WriteElementString(szCntName, szCntVal)

        itemExp = True
    End Function

End Module
