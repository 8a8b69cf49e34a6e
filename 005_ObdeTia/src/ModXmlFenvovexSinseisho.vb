''' <summary>
''' Converts SinPage.txt, a Shift_JIS text file of comma-separated lines in the folder returned by
''' GetTmpFolder, into a UTF-8 XML document at the path held in szgXmlFname.
''' makeFenvovexSinseishoXmlFile opens the reader and the XmlWriter, writes two nested wrapper
''' elements, and passes both to sinPageExport. sinPageExport calls itemExp once per element in a
''' fixed order, and each call turns one input line into one element. The mapping is purely
''' positional: the n-th line of the text file feeds the n-th element name, so the file and the call
''' list must stay in the same order.
''' </summary>
Module ModXmlFenvovexSinseisho
    Public Function makeFenvovexSinseishoXmlFile() As Boolean
        Dim szwTmpFolder As String = GetTmpFolder()
        AppendBackslash(szwTmpFolder)

        'Fenvovex
        Dim sFnameSpinPage As String = szwTmpFolder & "SinPage.txt"

        '出力対象XMLファイルのフォルダとファイル名を取得する
        Dim szOutputFname As String = szgXmlFname

        ' The reader is opened before the writer, so if XmlWriter.Create fails, the Catch below
        ' closes the reader before rethrowing; otherwise the text file would stay open.
        Dim srPage As New System.IO.StreamReader(sFnameSpinPage, System.Text.Encoding.GetEncoding("shift_jis"))
        'XMLファイルをUTF-8で開く
        Dim settings As New System.Xml.XmlWriterSettings()
        settings.Encoding = System.Text.Encoding.UTF8
        settings.Indent = True
        settings.IndentChars = ControlChars.Tab
        '属性値を改行して書き込む
        settings.NewLineOnAttributes = True
        '改行コードを指定する
        settings.NewLineChars = vbLf

        'XmlWriterを作成する
        Dim xw As System.Xml.XmlWriter = Nothing
        Try
            xw = System.Xml.XmlWriter.Create(szOutputFname, settings)
        Catch
            srPage.Close()
            Throw
        End Try
        ' Finally closes both streams whether or not writing succeeds, and any exception still
        ' reaches the caller, so the function either returns True or throws and never returns
        ' False.
        Try
            'ルート要素を書き込む
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("経営規模等評価申請書総合評定値請求書")
            'XMLファイルに書き込む  Fenvovex
            sinPageExport(xw, srPage)
            'ルート要素を閉じる
            xw.WriteEndElement()
            xw.WriteEndElement()
            '閉じる
            xw.Flush()
            Return True
        Finally
            xw.Close()
            srPage.Close()
        End Try
    End Function

    '一行読み込んで出力 2015.11.17
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean
        Dim szData As String = ""
        ' Takes the second comma-separated field, so the line "x,123,y" yields "123" and anything
        ' after a second comma is dropped. A line without a comma puts index 1 out of range, and
        ' ReadLine returns Nothing past the end, so the file needs at least as many lines as there
        ' are itemExp calls.
        szData = srPage.ReadLine.Split(","c)(1)
        ' WriteElementString escapes characters such as & and <, and an empty field still produces
        ' the element, with no content.
        xw.WriteElementString(szCntName, szData)
        Return True
    End Function

    'Fenvovex sinPage
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader) As Boolean
        itemExp(xw, srPage, "作成年月日")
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
        itemExp(xw, srPage, "前回申請時の大臣知事コード")
        itemExp(xw, srPage, "前回申請時の般特区分")
        itemExp(xw, srPage, "前回申請時の許可年度")
        itemExp(xw, srPage, "前回申請時の許可番号")
        itemExp(xw, srPage, "前回申請時の許可年月日")
        itemExp(xw, srPage, "審査基準日")
        itemExp(xw, srPage, "申請等の区分")
        itemExp(xw, srPage, "処理の区分1")
        itemExp(xw, srPage, "処理の区分2")
        itemExp(xw, srPage, "法人又は個人の別")
        itemExp(xw, srPage, "資本金額又は出資総額")
        itemExp(xw, srPage, "法人番号")
        itemExp(xw, srPage, "商号又は名称のフリガナ")
        itemExp(xw, srPage, "商号又は名称")
        itemExp(xw, srPage, "代表者又は個人の氏名のフリガナ")
        itemExp(xw, srPage, "代表者又は個人の氏名")
        itemExp(xw, srPage, "主たる営業所の所在地市区町村コード")
        itemExp(xw, srPage, "主たる営業所の所在地")
        itemExp(xw, srPage, "郵便番号")
        itemExp(xw, srPage, "電話番号")
        itemExp(xw, srPage, "許可を受けている建設業")
        itemExp(xw, srPage, "経営規模等評価等対象建設業")
        itemExp(xw, srPage, "自己資本額")
        itemExp(xw, srPage, "審査対象")
        itemExp(xw, srPage, "自己資本額_基準決算")
        itemExp(xw, srPage, "自己資本額_直前の審査基準日")
        itemExp(xw, srPage, "利益額2期平均")
        itemExp(xw, srPage, "審査対象事業年度_営業利益")
        itemExp(xw, srPage, "審査対象事業年度_減価償却実施額")
        itemExp(xw, srPage, "審査対象事業年度の前審査対象事業年度_営業利益")
        itemExp(xw, srPage, "審査対象事業年度の前審査対象事業年度_減価償却実施額")
        itemExp(xw, srPage, "技術職員数")
        itemExp(xw, srPage, "登録経営状況分析機関番号")
        itemExp(xw, srPage, "経営状況分析を受けた機関の名称")
        itemExp(xw, srPage, "経営規模等評価の再審査の申立を行う場合_審査結果の通知番号")
        itemExp(xw, srPage, "経営規模等評価の再審査の申立を行う場合_審査結果の通知の年月日")
        itemExp(xw, srPage, "経営規模等評価の再審査の申立を行う場合_再審査を求める事項")
        itemExp(xw, srPage, "経営規模等評価の再審査の申立を行う場合_再審査を求める理由")
        itemExp(xw, srPage, "連絡先_所属等")
        itemExp(xw, srPage, "連絡先_氏名")
        itemExp(xw, srPage, "連絡先_電話番号")
        itemExp(xw, srPage, "連絡先_ファックス番号")

        Return True
    End Function


End Module
