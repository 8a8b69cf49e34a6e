''' <summary>
''' Writes the 変更届出書決算変更届出用 XML from SinPage.txt. When the page file has content, sinPageExport
''' reads its 28 lines in a fixed order. itemExp writes each value and also returns it, which lets
''' sinPageExport keep the 大臣知事コード and pass it to itemExpDaijinChiji for the three 納付済額証明書 fields.
''' Those three lines are always read but written only when the code is "00". An empty page file
''' gives a form element with no children.
''' </summary>
Module ModXmlKyokaKessanHenko
    Public Function makeKyokaKessanHenkoXmlFile() As Boolean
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
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)
            'ヘッダ情報
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("変更届出書決算変更届出用")

            ' Peek returns -1 for an empty file, in which case only the empty 申請書 and form
            ' elements are written.
            If (srPage1.Peek() > -1) Then
                sinPageExport(xw, srPage1)
            End If

            xw.WriteEndElement()
            xw.WriteEndElement()

            xw.Flush()
        Finally
            'ファイルライタを閉じる
            If xw IsNot Nothing Then xw.Close()
            'テキストファイルを閉じる
            srPage1.Close()
        End Try
        ' Reached after the Finally completes without an exception; any error reaches the caller
        ' as an exception.
        Return True

    End Function

    '要素゛の内容を出力する
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srPage As System.IO.StreamReader _
                                         , szCntName As String) As String
        Dim wStrRowText As String = ""
        wStrRowText = srPage.ReadLine.Split(",")(1)
        xw.WriteElementString(szCntName, wStrRowText)

        ' Returning the value lets the caller branch on a field after it has already been written.
        Return wStrRowText
    End Function

    '要素゛の内容を出力する
    Private Function itemExpDaijinChiji(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srPage As System.IO.StreamReader _
                                         , szCntName As String _
                                         , szDaijinChijiCode As String) As String
        Dim ReadText As String = ""
        Dim wwStrRowText As String = ""

        '要素の読み飛ばし
        ReadText = srPage.ReadLine
        ' The line is consumed in every case so that later fields stay aligned. Only code "00"
        ' splits and writes it. For any other code, for example "01", the content is never parsed,
        ' nothing is written and an empty string is returned.
        Select Case szDaijinChijiCode
            Case "00"
                '知事の場合出力する
                wwStrRowText = ReadText.Split(",")(1)
                xw.WriteElementString(szCntName, wwStrRowText)
            Case Else
                '出力なし
        End Select

        Return wwStrRowText
    End Function


    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter _
                                   , ByRef srPage As System.IO.StreamReader) As Boolean
        Dim DaijinChiji As String = ""

        itemExp(xw, srPage, "作成年月日")

        ' The code captured here governs the three 納付済額証明書 lines read further down.
        DaijinChiji = itemExp(xw, srPage, "大臣知事コード")
        itemExp(xw, srPage, "般特区分")
        itemExp(xw, srPage, "許可年度")
        itemExp(xw, srPage, "許可番号")
        itemExp(xw, srPage, "法人番号")
        itemExp(xw, srPage, "申請者1")
        itemExp(xw, srPage, "申請者2")
        itemExp(xw, srPage, "申請者3")
        itemExp(xw, srPage, "代理人1")
        itemExp(xw, srPage, "代理人2")
        itemExp(xw, srPage, "届出先")
        itemExp(xw, srPage, "事業年度")
        itemExp(xw, srPage, "事業年度_自")
        itemExp(xw, srPage, "事業年度_至")
        itemExp(xw, srPage, "工事経歴書")
        itemExp(xw, srPage, "工事施工金額")
        itemExp(xw, srPage, "貸借対照表及び損益計算書")
        itemExp(xw, srPage, "株主資本等変動計算書及び注記表")
        itemExp(xw, srPage, "事業報告書")
        itemExp(xw, srPage, "附属明細表")
        itemExpDaijinChiji(xw, srPage, "法人税納付済額証明書", DaijinChiji)
        itemExpDaijinChiji(xw, srPage, "所得税納付済額証明書", DaijinChiji)
        itemExpDaijinChiji(xw, srPage, "事業税納付済額証明書", DaijinChiji)
        itemExp(xw, srPage, "使用人数")
        itemExp(xw, srPage, "令第3条に規定する使用人の一覧表")
        itemExp(xw, srPage, "定款")
        itemExp(xw, srPage, "健康保険等の加入状況")

        Return True
    End Function

End Module
