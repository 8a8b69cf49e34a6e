Imports System.Xml


Module ModXmlKyokaJyokinYakuinNinteiChosho
    ''' <summary>
    ''' Writes the officer experience-recognition record from SinPage.txt alone. Every field is read
    ''' by position: 60 lines in total, in exactly the order of the calls below.
    ''' </summary>
    Function makeKyokaJyokinYakuinNinteiChoshoXmlFile() As Boolean

        ' The page file is looked up in the shared temp folder from ModFolder, and the folder
        ' string goes through AppendBackslash before the file name is concatenated onto it.
        Dim szTmpFolder As String
        szTmpFolder = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szTmpFolder)

        Dim szTmpPage As String
        szTmpPage = szTmpFolder + "SinPage.txt"

        Dim szXmlFname As String
        Dim srPage As System.IO.StreamReader
        Dim xmlSetting As XmlWriterSettings
        Dim xmlOut As XmlWriter = Nothing

        ' The output path is taken from the module-level szgXmlFname, set outside this function;
        ' XmlWriter.Create replaces any existing file at that path.
        szXmlFname = szgXmlFname
        ' The reader is opened before the Try, so a missing or unreadable SinPage.txt throws here
        ' with nothing left to close; from this point on, the Finally block closes it.
        srPage = New System.IO.StreamReader(szTmpPage, System.Text.Encoding.GetEncoding("shift_jis"))
        xmlSetting = New XmlWriterSettings()
        ' Input is decoded as Shift_JIS but written as UTF-8, so the text is re-encoded;
        ' Encoding.UTF8 also makes the writer emit a byte-order mark and an utf-8 XML declaration.
        xmlSetting.Encoding = System.Text.Encoding.UTF8
        xmlSetting.Indent = True
        xmlSetting.IndentChars = vbTab
        xmlSetting.NewLineOnAttributes = True
        ' Lines are separated by LF alone rather than CRLF, with one tab per nesting level.
        xmlSetting.NewLineChars = vbLf

        Try
            xmlOut = XmlWriter.Create(szXmlFname, xmlSetting)
            ' root start:
            xmlOut.WriteStartElement("申請書")
            ' This form element sits inside the 申請書 root; the two WriteEndElement calls at the end
            ' close them in reverse order.
            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書")

            ' 認定を受ける者の氏名
            itemExp(xmlOut, srPage, "認定を受ける者の氏名")
            ' Each itemExp call consumes exactly one line of SinPage.txt, so inserting, removing
            ' or reordering any call shifts every later field onto the wrong data.
            itemExp(xmlOut, srPage, "生年月日")

            ' 常勤役員等になろうとする法人の名称
            itemExp(xmlOut, srPage, "常勤役員等になろうとする法人の名称")

            ' 常勤役員等になろうとする会社の許可申請の区分等及び許可年月日
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_1新規")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_2許可換え")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_3般特新規")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_4業種追加")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_5常勤役員等の変更")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_大臣知事コード")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_般特区分")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_許可年度")
            itemExp(xmlOut, srPage, "常勤役員等になろうとする会社の許可申請の区分等及び許可年月日_許可番号")

            ' 常勤役員等となって許可を受けようとする建設業の種類
            itemExp(xmlOut, srPage, "常勤役員等となつて許可を受けようとする建設業の種類")
            ' 認定しようとする経験
            itemExp(xmlOut, srPage, "認定しようとする経験")
            ' 認定しようとする経験を積んだ法人の名称
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の名称")

            ' 認定しようとする経験を積んだ法人の受けている建設業の許可
            xmlOut.WriteStartElement("認定しようとする経験を積んだ法人の受けている建設業の許可")

            ' This permit block is always written three times, 6 lines each, whether or not a slot
            ' is filled. SinPage.txt must therefore carry all 18 lines.
            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
            ' All three repetitions use identical child element names, so a reader of the XML can
            ' tell the slots apart only by their order inside the shared container.
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
            xmlOut.WriteEndElement()

            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
            xmlOut.WriteEndElement()

            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書_認定しようとする経験を積んだ法人の受けている建設業の許可繰り返し")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_大臣知事コード")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_般特区分")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年度")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可番号")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_許可年月日")
            itemExp(xmlOut, srPage, "認定しようとする経験を積んだ法人の受けている建設業の許可_建設業種")
            xmlOut.WriteEndElement()

            ' Closes the permit container opened before the three repeat blocks; by here, 33 lines
            ' have been read.
            xmlOut.WriteEndElement()

            ' 通算年数 年
            itemExp(xmlOut, srPage, "通算年数_年")
            ' 通算年数 月
            itemExp(xmlOut, srPage, "通算年数_月")

            ' 役員等に次ぐ職制上の地位にあることを認定する役職名
            xmlOut.WriteStartElement("役員等に次ぐ職制上の地位にあることを認定する役職名")

            ' Likewise three fixed title blocks of 3 lines each, 9 lines in all.
            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書_役員等に次ぐ職制上の地位にあることを認定する役職名繰り返し")
            ' The child element here has the same name as the container opened just above, so that
            ' name appears at two nesting levels.
            itemExp(xmlOut, srPage, "役員等に次ぐ職制上の地位にあることを認定する役職名")
            itemExp(xmlOut, srPage, "年月日_自")
            itemExp(xmlOut, srPage, "年月日_至")
            xmlOut.WriteEndElement()

            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書_役員等に次ぐ職制上の地位にあることを認定する役職名繰り返し")
            itemExp(xmlOut, srPage, "役員等に次ぐ職制上の地位にあることを認定する役職名")
            itemExp(xmlOut, srPage, "年月日_自")
            itemExp(xmlOut, srPage, "年月日_至")
            xmlOut.WriteEndElement()

            xmlOut.WriteStartElement("常勤役員等が有する業務経験の認定に関する調書_役員等に次ぐ職制上の地位にあることを認定する役職名繰り返し")
            itemExp(xmlOut, srPage, "役員等に次ぐ職制上の地位にあることを認定する役職名")
            itemExp(xmlOut, srPage, "年月日_自")
            itemExp(xmlOut, srPage, "年月日_至")
            xmlOut.WriteEndElement()

            ' Closes the title container after its three repeat blocks, which read 9 lines in all.
            xmlOut.WriteEndElement()

            ' 役員等に次ぐ職制上の地位にあることを認定する役職の主な職務内容
            itemExp(xmlOut, srPage, "役員等に次ぐ職制上の地位にあることを認定する役職の主な職務内容")

            ' 認定の基礎とした資料
            itemExp(xmlOut, srPage, "認定の基礎とした資料_1組織図")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_1その他")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_2業務分掌規程")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_2稟議書")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_2その他")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3定款")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3執行役員規定")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3執行役員職務分掌規程")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3取締役会規則")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3取締役就業規則")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3取締役会の議事録")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_3その他")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_4人事発令書")
            itemExp(xmlOut, srPage, "認定の基礎とした資料_4その他")
            itemExp(xmlOut, srPage, "備考")

            ' close root
            xmlOut.WriteEndElement()
            xmlOut.WriteEndElement()

            ' Flush pushes buffered output to the file before Close runs in the Finally block.
            xmlOut.Flush()
        Finally
            ' 後処理（実行されます）
            If xmlOut IsNot Nothing Then xmlOut.Close()
            srPage.Close()
        End Try
        ' Only reached when every write succeeded; any failure leaves as an exception, so this
        ' function never returns False.
        Return True

    End Function

    ''' <summary>
    ''' Second comma field only, e.g. "label,1" gives "1", and text after a further comma is
    ''' dropped. A missing comma or the end of the file throws; the Finally block still closes both
    ''' files.
    ''' </summary>
    Private Function itemExp(ByRef xw As XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean

        Dim sp() As String
        Dim szCnt As String
        szCnt = ""

        ' Split keeps empty fields, so a line such as "label," gives an empty second field and an
        ' empty element; "a,b,c" splits into three parts, and only "b" is used.
        sp = srPage.ReadLine.Split(",")
        ' The first field is never compared with szCntName, so the labels in the file do not need
        ' to match the element names; only the position counts.
        szCnt = sp(1)

        ' element start
        xw.WriteElementString(szCntName, szCnt)

        ' Always True, so callers learn of a bad line only through an exception.
        Return True
    End Function
End Module
