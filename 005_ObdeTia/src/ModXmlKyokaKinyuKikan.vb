''' <summary>
''' Builds the 主要取引金融機関名 XML. kinyukikan turns every four lines of SinRow.txt into one repetition
''' element holding the four institution-category values. The readers and the writer are opened
''' inside the Try, and each is closed in the Finally only if it was created, so a missing input
''' file leaves nothing open.
''' </summary>
Module ModXmlKyokaKinyuKikan
    Public Function makeKyokaKinyuKikanXmlFile() As Boolean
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
        Dim srPage1 As System.IO.StreamReader = Nothing
        Dim srRow1 As System.IO.StreamReader = Nothing

        'XMLライターオブジェクトの生成
        Dim settings As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            srPage1 = New System.IO.StreamReader(wStrPreFnameSinPage1, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow1 = New System.IO.StreamReader(wStrPreFnameSinRow1, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(wFnameXml, settings)

            'ヘッダ情報
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("主要取引金融機関名")
            ' All content comes from SinRow.txt; an empty file gives an empty 主要取引金融機関名 element.
            kinyukikan(xw, srRow1)
            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()
        Finally
            'ファイルライタを閉じる
            If xw IsNot Nothing Then xw.Close()
            If srRow1 IsNot Nothing Then srRow1.Close()
            'テキストファイルを閉じる
            If srPage1 IsNot Nothing Then srPage1.Close()
        End Try

        ' Reached only without an exception, so the result is True whenever the function returns.
        Return True
    End Function

    Private Sub kinyukikan(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srRow As System.IO.StreamReader)
        ' Each pass consumes four lines, one per category, in the order written below. A line
        ' count that is not a multiple of four ends with an exception when ReadLine returns
        ' Nothing.
        While (srRow.Peek() > -1)
            xw.WriteStartElement("主要取引金融機関名繰り返し")
            getSetContent(xw, srRow, "政府関係金融機関")
            getSetContent(xw, srRow, "普通銀行長期信用銀行")
            getSetContent(xw, srRow, "株式会社商工組合中央金庫信用金庫信用協同組合")
            getSetContent(xw, srRow, "その他の金融機関")
            xw.WriteEndElement()
        End While
    End Sub




    '行内容テキストを読込み、XMLとして出力する
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter _
                                        , ByRef srRow As System.IO.StreamReader _
                                         , szCntName As String _
                                        , Optional bWrite As Boolean = True) As Boolean
        Dim wStrRowText As String = ""
        ' Reads one line and keeps its second comma-separated field; with bWrite False, the line
        ' would be consumed without writing anything.
        wStrRowText = srRow.ReadLine.Split(",")(1)
        If bWrite = True Then
            xw.WriteElementString(szCntName, wStrRowText)
        End If

        Return True
    End Function



End Module
