''' <summary>
''' Converts SinPage.txt alone into the XML for the statement on the business experience of a person
''' who directly assists full-time officers. There is no row file: each pass of the loop uses a
''' fixed block of 60 page lines and writes one repeat element, so the page file must hold a whole
''' number of such blocks. The license list and the job-title list always get exactly three slots
''' each, written whether or not the lines hold values. All values pass through itemExp, one line
''' each.
''' </summary>
Module ModXmlKyokaJyokinYakuinHosaNinteiChosho
    Public Function makeKyokaJyokinYakuinHosaNinteiChoshoXmlFile() As Boolean
        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmpFolder)
        Dim szPageTxiFnam As String = szTmpFolder + "SinPage.txt"
        Dim szSeikyushoXmlFname As String = ModMain.szgXmlFname

        ' Opened before the Try, so a missing SinPage.txt throws before any output file is
        ' created.
        Dim srPage As New System.IO.StreamReader(szPageTxiFnam, System.Text.Encoding.GetEncoding("shift_jis"))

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
            ' The writer is created inside the Try, so Finally still closes the page reader if
            ' creation fails.
            xw = System.Xml.XmlWriter.Create(szSeikyushoXmlFname, xs)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書")

            ' Each pass reads 15 applicant lines, 18 license lines, 2 period lines, 9 job-title
            ' lines and 16 closing lines, 60 in all; a 120-line file gives two repeat elements. If
            ' the file ends partway through a block, itemExp reads Nothing and throws.
            Do While (srPage.Peek > -1)
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書繰り返し")

                itemExp(xw, srPage, "認定を受ける者の氏名")
                itemExp(xw, srPage, "生年月日")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする法人の名称")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_1新規")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_2許可換え")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_3般特新規")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_4業種追加")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_5常勤役員等の変更")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_大臣知事コード")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_般特区分")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_許可年度")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者になろうとする会社の許可申請の区分等及び許可年月日_許可番号")
                itemExp(xw, srPage, "常勤役員等を直接に補佐する者となつて許可を受けようとする建設業の種類")
                itemExp(xw, srPage, "認定しようとする経験")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の名称")

                ' Three fixed license slots of six lines each follow; every slot uses the same six
                ' element names, so only its position tells the slots apart.
                xw.WriteStartElement("認定しようとする経験を積んだ法人の受けている建設業の許可")
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
                xw.WriteEndElement()
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
                xw.WriteEndElement()
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
                itemExp(xw, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
                xw.WriteEndElement()
                ' Closes the license list; the two period lines that follow belong directly to the
                ' record element.
                xw.WriteEndElement()

                itemExp(xw, srPage, "通算年数_年")
                itemExp(xw, srPage, "通算年数_月")

                ' The job-title list also has three fixed slots of three lines each: title, start
                ' and end.
                xw.WriteStartElement("役員等に次ぐ職制上の地位にあることを認定する役職名")
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書_役員等に次ぐ職制上の地位にあることを認定する役職名繰り返し")
                itemExp(xw, srPage, "補佐する者に認定する役職名")
                itemExp(xw, srPage, "年月日_自")
                itemExp(xw, srPage, "年月日_至")
                xw.WriteEndElement()
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書_役員等に次ぐ職制上の地位にあることを認定する役職名繰り返し")
                itemExp(xw, srPage, "補佐する者に認定する役職名")
                itemExp(xw, srPage, "年月日_自")
                itemExp(xw, srPage, "年月日_至")
                xw.WriteEndElement()
                xw.WriteStartElement("常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書_役員等に次ぐ職制上の地位にあることを認定する役職名繰り返し")
                itemExp(xw, srPage, "補佐する者に認定する役職名")
                itemExp(xw, srPage, "年月日_自")
                itemExp(xw, srPage, "年月日_至")
                xw.WriteEndElement()
                xw.WriteEndElement()
                ' The rest of the block is flat: one duties line, fourteen supporting-document
                ' fields and a remarks line, sixteen lines in all.
                itemExp(xw, srPage, "役員等に次ぐ職制上の地位にあることを認定する役職の主な職務内容")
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

                ' Closes this record's repeat element before the loop checks the page file for
                ' more lines.
                xw.WriteEndElement()
            Loop

            xw.WriteEndElement()
            ' With an empty page file, the loop never runs and both elements are written with no
            ' children.
            xw.WriteEndElement()

            '確定する
            xw.Flush()
        Finally
            If xw IsNot Nothing Then xw.Close()
            srPage.Close()
        End Try
        ' Reached only after a successful write; exceptions pass to the caller after Finally
        ' closes the writer and the reader.
        Return True
    End Function

    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, szCntName As String) As Boolean
        Dim aryBuf As String = ""
        ' Keeps the second comma field only, so "x,ABC,y" gives "ABC"; a line with no comma raises
        ' IndexOutOfRangeException.
        aryBuf = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, aryBuf)
        Return True
    End Function
End Module
