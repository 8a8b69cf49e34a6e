''' <summary>
''' Converts the Shift_JIS text file SinPage.txt in the temporary folder into a UTF-8 XML document
''' at the path held in ModMain.szgXmlFname. The public function opens three nested elements under
''' the 申請書 root. It then calls itemExp once per field in a fixed order, and each call consumes
''' exactly the next text line, so the call order must match the line order of the text file.
''' itemExp keeps only the second comma-separated field of a line as the element's text. The writer
''' and the reader are closed in a Finally block whether or not writing succeeds.
''' </summary>
Module ModXmlKyokaJyokinYakuinShomeisho
    ''' <summary>
    ''' Returns True once the XML has been written. Any failure, such as a missing SinPage.txt, too
    ''' few lines, a line without a comma or an output path that cannot be opened, reaches the
    ''' caller as an exception rather than as False.
    ''' </summary>
    Public Function makeKyokaJyokinYakuinShomeishoXmlFile() As Boolean
        '作成するファイル名称を取得する
        Dim wStrPreFnameSinPage1 As String = ""

        '作成するXMLファイル名称を取得する
        Dim wFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(wFolder)
        wStrPreFnameSinPage1 = wFolder & "SinPage.txt"
        ' The output path comes from shared module state, so it must be set before this function
        ' runs; XmlWriter.Create replaces any file already at that path.
        Dim wFnameXml As String = ModMain.szgXmlFname

        'テキストファイルを開く（１面部分、申請内容に応じて増える行）
        Dim srPage1 As New System.IO.StreamReader(wStrPreFnameSinPage1, System.Text.Encoding.GetEncoding("shift_jis"))

        'XMLライターオブジェクトの生成
        Dim settings As New System.Xml.XmlWriterSettings
        ' Output is UTF-8 with tab indentation and LF line ends. No attributes are written here,
        ' so NewLineOnAttributes has no visible effect.
        settings.Encoding = System.Text.Encoding.UTF8
        settings.Indent = True
        settings.IndentChars = ("" & vbTab)
        settings.NewLineOnAttributes = True
        settings.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            ' The writer is created inside the Try so that the Finally still closes the text
            ' reader if the output cannot be opened. In that case xw stays Nothing, which is why
            ' the close is guarded.
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)
            'ヘッダ情報
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("常勤役員等及び当該常勤役員等を直接に補佐する者の証明書")


            ' All fields go into a single repetition element, so each call produces one record.
            xw.WriteStartElement("常勤役員等及び当該常勤役員等を直接に補佐する者の証明書繰り返し")

            ' SinPage.txt must supply lines in exactly this order: 36 for the first page, then 29
            ' each for pages two to four, 123 in all. Lines after the 123rd are never read.
            itemExp(xw, srPage1, "第7条第1号ロ1")
            itemExp(xw, srPage1, "第7条第1号ロ2")
            itemExp(xw, srPage1, "第一面_役職名等")
            itemExp(xw, srPage1, "第一面_経験年数_自1")
            itemExp(xw, srPage1, "第一面_経験年数_至1")
            itemExp(xw, srPage1, "第一面_経験年数1")
            itemExp(xw, srPage1, "第一面_経験月数1")
            itemExp(xw, srPage1, "第一面_経験年数_自2")
            itemExp(xw, srPage1, "第一面_経験年数_至2")
            itemExp(xw, srPage1, "第一面_経験年数2")
            itemExp(xw, srPage1, "第一面_経験月数2")
            itemExp(xw, srPage1, "第一面_証明者と被証明者との関係")
            itemExp(xw, srPage1, "第一面_備考")
            itemExp(xw, srPage1, "第一面_作成年月日1")
            itemExp(xw, srPage1, "証明者1")
            itemExp(xw, srPage1, "証明者2")
            itemExp(xw, srPage1, "証明者3")
            itemExp(xw, srPage1, "許可申請者の種類")
            itemExp(xw, srPage1, "第一面_作成年月日2")
            itemExp(xw, srPage1, "第一面_申請先届出先")
            itemExp(xw, srPage1, "第一面_申請者届出者1")
            itemExp(xw, srPage1, "第一面_申請者届出者2")
            itemExp(xw, srPage1, "第一面_申請者届出者3")
            itemExp(xw, srPage1, "第一面_申請又は届出の区分")
            itemExp(xw, srPage1, "第一面_変更の年月日")
            itemExp(xw, srPage1, "第一面_大臣知事コード")
            itemExp(xw, srPage1, "第一面_般特区分")
            itemExp(xw, srPage1, "第一面_許可年度")
            itemExp(xw, srPage1, "第一面_許可番号")
            itemExp(xw, srPage1, "第一面_許可年月日")
            itemExp(xw, srPage1, "第一面_氏名のフリガナ")
            itemExp(xw, srPage1, "第一面_氏名")
            itemExp(xw, srPage1, "第一面_生年月日")
            itemExp(xw, srPage1, "第一面_住所")
            itemExp(xw, srPage1, "第一面_氏名変更前")
            itemExp(xw, srPage1, "第一面_生年月日変更前")

            ' The second page starts at the 37th text line. Compared with the first page, it
            ' leaves out the two 第7条 items, the three certifier lines, the applicant type and one
            ' of the two creation dates, and it puts the date and applicant lines first.
            itemExp(xw, srPage1, "第二面_作成年月日")
            itemExp(xw, srPage1, "第二面_申請先届出先")
            itemExp(xw, srPage1, "第二面_申請者届出者1")
            itemExp(xw, srPage1, "第二面_申請者届出者2")
            itemExp(xw, srPage1, "第二面_申請者届出者3")
            itemExp(xw, srPage1, "第二面_役職名等")
            itemExp(xw, srPage1, "第二面_経験年数_自1")
            itemExp(xw, srPage1, "第二面_経験年数_至1")
            itemExp(xw, srPage1, "第二面_経験年数1")
            itemExp(xw, srPage1, "第二面_経験月数1")
            itemExp(xw, srPage1, "第二面_経験年数_自2")
            itemExp(xw, srPage1, "第二面_経験年数_至2")
            itemExp(xw, srPage1, "第二面_経験年数2")
            itemExp(xw, srPage1, "第二面_経験月数2")
            itemExp(xw, srPage1, "第二面_証明者と被証明者との関係")
            itemExp(xw, srPage1, "第二面_備考")
            itemExp(xw, srPage1, "第二面_申請又は届出の区分")
            itemExp(xw, srPage1, "第二面_変更の年月日")
            itemExp(xw, srPage1, "第二面_大臣知事コード")
            itemExp(xw, srPage1, "第二面_般特区分")
            itemExp(xw, srPage1, "第二面_許可年度")
            itemExp(xw, srPage1, "第二面_許可番号")
            itemExp(xw, srPage1, "第二面_許可年月日")
            itemExp(xw, srPage1, "第二面_氏名のフリガナ")
            itemExp(xw, srPage1, "第二面_氏名")
            itemExp(xw, srPage1, "第二面_生年月日")
            itemExp(xw, srPage1, "第二面_住所")
            itemExp(xw, srPage1, "第二面_氏名変更前")
            itemExp(xw, srPage1, "第二面_生年月日変更前")

            itemExp(xw, srPage1, "第三面_作成年月日")
            itemExp(xw, srPage1, "第三面_申請先届出先")
            itemExp(xw, srPage1, "第三面_申請者届出者1")
            itemExp(xw, srPage1, "第三面_申請者届出者2")
            itemExp(xw, srPage1, "第三面_申請者届出者3")
            itemExp(xw, srPage1, "第三面_役職名等")
            itemExp(xw, srPage1, "第三面_経験年数_自1")
            itemExp(xw, srPage1, "第三面_経験年数_至1")
            itemExp(xw, srPage1, "第三面_経験年数1")
            itemExp(xw, srPage1, "第三面_経験月数1")
            itemExp(xw, srPage1, "第三面_経験年数_自2")
            itemExp(xw, srPage1, "第三面_経験年数_至2")
            itemExp(xw, srPage1, "第三面_経験年数2")
            itemExp(xw, srPage1, "第三面_経験月数2")
            itemExp(xw, srPage1, "第三面_証明者と被証明者との関係")
            itemExp(xw, srPage1, "第三面_備考")
            itemExp(xw, srPage1, "第三面_申請又は届出の区分")
            itemExp(xw, srPage1, "第三面_変更の年月日")
            itemExp(xw, srPage1, "第三面_大臣知事コード")
            itemExp(xw, srPage1, "第三面_般特区分")
            itemExp(xw, srPage1, "第三面_許可年度")
            itemExp(xw, srPage1, "第三面_許可番号")
            itemExp(xw, srPage1, "第三面_許可年月日")
            itemExp(xw, srPage1, "第三面_氏名のフリガナ")
            itemExp(xw, srPage1, "第三面_氏名")
            itemExp(xw, srPage1, "第三面_生年月日")
            itemExp(xw, srPage1, "第三面_住所")
            itemExp(xw, srPage1, "第三面_氏名変更前")
            itemExp(xw, srPage1, "第三面_生年月日変更前")

            itemExp(xw, srPage1, "第四面_作成年月日")
            itemExp(xw, srPage1, "第四面_申請先届出先")
            itemExp(xw, srPage1, "第四面_申請者届出者1")
            itemExp(xw, srPage1, "第四面_申請者届出者2")
            itemExp(xw, srPage1, "第四面_申請者届出者3")
            itemExp(xw, srPage1, "第四面_役職名等")
            itemExp(xw, srPage1, "第四面_経験年数_自1")
            itemExp(xw, srPage1, "第四面_経験年数_至1")
            itemExp(xw, srPage1, "第四面_経験年数1")
            itemExp(xw, srPage1, "第四面_経験月数1")
            itemExp(xw, srPage1, "第四面_経験年数_自2")
            itemExp(xw, srPage1, "第四面_経験年数_至2")
            itemExp(xw, srPage1, "第四面_経験年数2")
            itemExp(xw, srPage1, "第四面_経験月数2")
            itemExp(xw, srPage1, "第四面_証明者と被証明者との関係")
            itemExp(xw, srPage1, "第四面_備考")
            itemExp(xw, srPage1, "第四面_申請又は届出の区分")
            itemExp(xw, srPage1, "第四面_変更の年月日")
            itemExp(xw, srPage1, "第四面_大臣知事コード")
            itemExp(xw, srPage1, "第四面_般特区分")
            itemExp(xw, srPage1, "第四面_許可年度")
            itemExp(xw, srPage1, "第四面_許可番号")
            itemExp(xw, srPage1, "第四面_許可年月日")
            itemExp(xw, srPage1, "第四面_氏名のフリガナ")
            itemExp(xw, srPage1, "第四面_氏名")
            itemExp(xw, srPage1, "第四面_生年月日")
            itemExp(xw, srPage1, "第四面_住所")
            itemExp(xw, srPage1, "第四面_氏名変更前")
            itemExp(xw, srPage1, "第四面_生年月日変更前")

            ' Closes, innermost first, the repetition element, the certificate element and the 申請書
            ' root, matching the three WriteStartElement calls above.
            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.WriteEndElement()

            xw.Flush()
        Finally
            'ファイルライタを閉じる
            If xw IsNot Nothing Then xw.Close()
            'テキストファイルを閉じる
            srPage1.Close()
        End Try
        ' This line is reached only when no exception was raised, so the function returns True
        ' whenever it returns at all.
        Return True

    End Function

    '要素゛の内容を出力する
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srPage As System.IO.StreamReader _
                                         , szCntName As String) As Boolean
        Dim wStrRowText As String = ""
        ' Reads exactly one line and keeps the field after the first comma: "03,ABC" gives "ABC".
        ' Field 0 is discarded and anything after a second comma is dropped, so a value cannot
        ' contain a comma. A line with no comma raises IndexOutOfRangeException, and reading past
        ' the end makes ReadLine return Nothing, so the Split call throws.
        wStrRowText = srPage.ReadLine.Split(",")(1)
        ' WriteElementString escapes characters such as < and &, so values from the text file need
        ' no escaping beforehand.
        xw.WriteElementString(szCntName, wStrRowText)

        Return True
    End Function

    '行内容テキストを読込み、XMLとして出力する
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter _
                                     , ByRef srRow As System.IO.StreamReader) As Boolean
        '空要素ならばすぐ抜ける
        If srRow.Peek() <= -1 Then
            ' When the reader is exhausted, nothing is read or written and the result is still
            ' True.
            Return True
        End If

        ' A record spans four lines: three single-value lines, then one line of paired values
        ' handled by itemExpSikakuGyoshu.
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
        ' Every pair comes from this single line. Field 0 is skipped, and fields 1 and 2, 3 and 4
        ' and so on form up to eight pairs.
        wArrText = srPage.ReadLine.Split(",")

        For i = 0 To 7
            'データ格納範囲を超える場合
            If (i * 2 + 1 + 1) >= wArrText.Length Then
                ' The loop stops at the first pair whose second field is missing. For "k,A,B,C,D"
                ' (5 fields), i=0 reads indices 1 and 2 and i=1 reads 3 and 4. At i=2 the needed
                ' index 6 is not below 5, so the loop exits after two pairs. An unpaired trailing
                ' field and anything past index 16 are ignored.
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
