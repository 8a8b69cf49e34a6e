''' <summary>
''' Builds an XML document whose 申請書 root holds a 株主出資者調書 element, using two Shift_JIS files from
''' the temporary folder. SinPage.txt supplies a single 単位 value. SinRow.txt is read in groups of
''' three lines, and each group becomes one repetition element. The readers and the writer are all
''' opened inside the Try, and the Finally closes each one only if it was created.
''' </summary>
Module ModXmlKyokaKabunusiChosho
    Public Function makeKyokaKabunusiChoshoXmlFile() As Boolean
        '作成するファイル名称を取得する
        Dim wStrPreFnameSinPage1 As String = ""
        Dim wStrPreFnameSinRow1 As String = ""

        '作成するXMLファイル名称を取得する
        Dim wFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(wFolder)
        wStrPreFnameSinPage1 = wFolder & "SinPage.txt"
        wStrPreFnameSinRow1 = wFolder & "SinRow.txt"
        Dim wFnameXml As String = ModMain.szgXmlFname

        Dim srPage1 As System.IO.StreamReader = Nothing
        Dim srRow1 As System.IO.StreamReader = Nothing
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            'テキストファイルを開く（１面部分、申請内容に応じて増える行）
            srPage1 = New System.IO.StreamReader(wStrPreFnameSinPage1, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow1 = New System.IO.StreamReader(wStrPreFnameSinRow1, System.Text.Encoding.GetEncoding("shift_jis"))

            'XMLライターオブジェクトの生成
            Dim settings As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)

            'ヘッダ情報
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("株主出資者調書")

            ' Only the first line of SinPage.txt is read.
            getSetContent(xw, srPage1, "単位")

            xw.WriteStartElement("株主出資者")
            ' The loop runs while SinRow.txt has unread characters, and each pass consumes three
            ' lines, so the file should hold a multiple of three lines. An empty file yields an
            ' empty 株主出資者 element.
            While (srRow1.Peek() > -1)
                xw.WriteStartElement("株主出資者繰り返し")
                getSetContent(xw, srRow1, "株主出資者名")
                getSetContent(xw, srRow1, "住所")
                getSetContent(xw, srRow1, "所有株数又は出資の価額")
                xw.WriteEndElement()
            End While
            xw.WriteEndElement()

            xw.WriteEndElement()


            xw.WriteEndElement()

            xw.Flush()
            ' Returning from inside the Try still runs the Finally before control leaves the
            ' function.
            Return True
        Finally
            'ファイルライタを閉じる
            If xw IsNot Nothing Then xw.Close()
            If srRow1 IsNot Nothing Then srRow1.Close()
            'テキストファイルを閉じる
            If srPage1 IsNot Nothing Then srPage1.Close()
        End Try

    End Function

    '行内容テキストを読込み、XMLとして出力する
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srRow As System.IO.StreamReader _
                                         , szCntName As String _
                                        , Optional bWrite As Boolean = True) As Boolean
        Dim wStrRowText As String = ""
        ' The line is consumed even when bWrite is False, which lets a caller skip a line and keep
        ' later reads aligned. The value kept is the second comma-separated field.
        wStrRowText = srRow.ReadLine.Split(",")(1)
        If bWrite = True Then
            xw.WriteElementString(szCntName, wStrRowText)
        End If

        Return True
    End Function

End Module
