''' <summary>
''' Generates the 健康保険等の加入状況 XML from SinPage.txt and SinRow.txt. The main function calls pageExport
''' repeatedly while the page reader still has data. Each pass writes 13 header values from the page
''' file, then an 営業所 element built from row-file records, then two totals from the page file.
''' getSetContent reads one line and writes its second comma-separated field. The writer, the row
''' reader and the page reader are all closed in the Finally.
''' </summary>
Module ModXmlKyokaKenkoHoken
    Public Function makeKyokaKenkoHokenXmlFile() As Boolean
        '作成するファイル名称を取得する
        Dim wStrPreFnameSinPage1 As String = ""
        Dim wStrPreFnameSinRow1 As String = ""

        '作成するXMLファイル名称を取得する
        Dim wFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(wFolder)
        wStrPreFnameSinPage1 = wFolder & "SinPage.txt"
        wStrPreFnameSinRow1 = wFolder & "SinRow.txt"
        Dim wFnameXml As String = ModMain.szgXmlFname

        'テキストファイルを開く（１面部分、申請内容に応じて増える行）
        Dim srPage1 As New System.IO.StreamReader(wStrPreFnameSinPage1, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRow1 As System.IO.StreamReader = Nothing

        'XMLライターオブジェクトの生成
        Dim settings As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            ' The row reader is opened inside the Try, so the Finally still closes the page reader
            ' if SinRow.txt cannot be opened.
            srRow1 = New System.IO.StreamReader(wStrPreFnameSinRow1, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)
            'ヘッダ情報
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("健康保険等の加入状況")

            ' Each pass consumes 15 page lines, 13 before the office block and 2 after it. A
            ' remainder shorter than 15 lines ends in an exception once ReadLine returns Nothing.
            While (srPage1.Peek() > -1)
                pageExport(xw, srPage1, srRow1)
            End While

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()
            Return True

        Finally
            'ファイルライタを閉じる
            If xw IsNot Nothing Then xw.Close()
            If srRow1 IsNot Nothing Then srRow1.Close()
            'テキストファイルを閉じる
            srPage1.Close()
        End Try

    End Function

    ''' <summary>
    ''' One page's fields are written directly under 健康保険等の加入状況 with no per-page wrapper element, so
    ''' successive passes appear as repeated sibling groups.
    ''' </summary>
    Private Function pageExport(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srPage As System.IO.StreamReader _
                                        , ByRef srRow As System.IO.StreamReader) As Boolean
        '作成年月日
        getSetContent(xw, srPage, "作成年月日")
        '健康保険等の加入状況の届出の内容
        getSetContent(xw, srPage, "届出の内容")
        '申請先届出先
        getSetContent(xw, srPage, "申請先届出先")
        '申請者・届出者1
        getSetContent(xw, srPage, "申請者届出者1")
        '申請者・届出者2
        getSetContent(xw, srPage, "申請者届出者2")
        '申請者・届出者3
        getSetContent(xw, srPage, "申請者届出者3")
        '代理人1
        getSetContent(xw, srPage, "代理人1")
        '代理人2
        getSetContent(xw, srPage, "代理人2")
        '大臣知事コード
        getSetContent(xw, srPage, "大臣知事コード")
        '般特区分
        getSetContent(xw, srPage, "般特区分")
        '許可年度
        getSetContent(xw, srPage, "許可年度")
        '許可番号
        getSetContent(xw, srPage, "許可番号")
        '許可年月日
        getSetContent(xw, srPage, "許可年月日")
        '営業所
        xw.WriteStartElement("営業所")

        ' Each office record is nine consecutive lines of SinRow.txt, and the loop continues until
        ' that reader reaches its end.
        While (srRow.Peek() > -1)
            xw.WriteStartElement("健康保険等の加入状況_営業所繰り返し")
            '営業所の名称
            getSetContent(xw, srRow, "営業所の名称")
            '従業員の数
            getSetContent(xw, srRow, "従業員数")
            '役員または個人事業主の数
            getSetContent(xw, srRow, "役員又は個人事業主")
            '健康保険加入状況
            getSetContent(xw, srRow, "保険の加入状況_健康保険")
            '厚生年金加入状況
            getSetContent(xw, srRow, "保険の加入状況_厚生年金保険")
            '雇用保険加入状況
            getSetContent(xw, srRow, "保険の加入状況_雇用保険")
            '事業所整理記号等
            getSetContent(xw, srRow, "事業所整理記号等_健康保険")
            ' The three 事業所整理記号等 lines follow the same health, pension and employment order as the
            ' three 加入状況 lines above.
            getSetContent(xw, srRow, "事業所整理記号等_厚生年金保険")
            getSetContent(xw, srRow, "事業所整理記号等_雇用保険")
            '終了
            xw.WriteEndElement()
        End While

        '終了
        xw.WriteEndElement()


        '従業員数合計
        getSetContent(xw, srPage, "従業員数_合計")

        '役員数及び個人事業主数_合計
        getSetContent(xw, srPage, "役員又は個人事業主_合計")


        Return True
    End Function


    '行内容テキストを読込み、XMLとして出力する
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srRow As System.IO.StreamReader _
                                         , szCntName As String _
                                        , Optional bWrite As Boolean = True) As Boolean
        Dim wStrRowText As String = ""
        ' With bWrite False, the line would still be consumed, keeping later reads aligned. Every
        ' call in this file uses the default True.
        wStrRowText = srRow.ReadLine.Split(",")(1)
        If bWrite = True Then
            xw.WriteElementString(szCntName, wStrRowText)
        End If

        Return True
    End Function


End Module
