''' <summary>
''' Builds the 株主資本等変動計算書 XML document under a 申請書 root from two Shift_JIS text files in the
''' temporary folder, and writes it to the file named by ModMain.szgXmlFname. SinRow.txt holds the
''' fixed part of the statement as one line per cell, read strictly in sequence. SinPage.txt holds a
''' variable number of free-entry rows that are read until the stream ends. Names come from the
''' second comma field and amounts from the third. Blank amounts and columns flagged off are read
''' but not written, so the order of calls fixes the meaning of every line.
''' </summary>
Module ModXmlZaiHendo
    ''' <summary>
    ''' There is no Catch, so a missing file, a malformed line or a write error reaches the caller;
    ''' True is returned only after the whole statement has been written and flushed.
    ''' </summary>
    Public Function makeZaiHendoXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)
        Dim srcHeader As String = szTmpFolder & "SinPage.txt"
        Dim srcBody As String = szTmpFolder & "SinRow.txt"

        Dim tergetFile As String = ModMain.szgXmlFname

        Dim srPage As IO.StreamReader = Nothing
        Dim srRow As IO.StreamReader = Nothing

        Dim xwSetting As Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As Xml.XmlWriter = Nothing

        Try
            srPage = New IO.StreamReader(srcHeader, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow = New IO.StreamReader(srcBody, System.Text.Encoding.GetEncoding("shift_jis"))
            ' The output file is created only after both inputs have opened, so a missing input
            ' neither creates nor overwrites it.
            xw = Xml.XmlWriter.Create(tergetFile, xwSetting)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("株主資本等変動計算書")
            hendoExport(xw, srPage, srRow)
            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.Flush()
            Return True
        Finally
            ' The writer is closed first, then the readers; the output is released even after an
            ' exception, which can leave a partly written file.
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try
    End Function

    'その他利益剰余金は準備金と積立金の２つまで。それ以上の場合は空白行で繋ぐ(JS:buffer.js)
    'その他利益剰余金が複数の場合は、剰余金の配当から自己株式の処分までの節で繋ぐこと
    Private Function hendoExport(ByRef xw As Xml.XmlWriter, _
                                 ByRef srPage As IO.StreamReader, _
                                 ByRef srRow As IO.StreamReader) As Boolean
        ' Writes the statement sections in output order and interleaves the two readers: SinRow
        ' supplies two name lines and five sections, SinPage supplies the free-entry rows, then
        ' SinRow supplies three more sections. Each section reads nineteen lines, one per column,
        ' so SinRow must hold 2 + 8 × 19 = 154 lines. Extra lines are ignored, and a short file
        ' throws.
        Dim szBuf As String = ""

        ' The two name lines use field 1 and are written even when blank, unlike the amounts.
        szBuf = srRow.ReadLine.Split(",")(1)
        xw.WriteElementString("その他利益剰余金_準備金科目名", szBuf)
        szBuf = srRow.ReadLine.Split(",")(1)
        xw.WriteElementString("その他利益剰余金_積立金科目名", szBuf)

        '当期首残高
        xw.WriteStartElement("当期首残高")
        ' Column order is the same in every section; reordering or dropping any call shifts every
        ' later line into the wrong column.
        getSetKingaku(xw, srRow, "資本金")
        getSetKingaku(xw, srRow, "新株式申込証拠金")
        getSetKingaku(xw, srRow, "資本準備金")
        getSetKingaku(xw, srRow, "その他資本剰余金")
        getSetKingaku(xw, srRow, "資本剰余金合計")
        getSetKingaku(xw, srRow, "利益準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金")
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金")
        getSetKingaku(xw, srRow, "利益剰余金合計")
        getSetKingaku(xw, srRow, "自己株式")
        getSetKingaku(xw, srRow, "自己株式申込証拠金")
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金")
        getSetKingaku(xw, srRow, "繰延ヘッジ損益")
        getSetKingaku(xw, srRow, "土地再評価差額金")
        getSetKingaku(xw, srRow, "評価と換算差額等合計")
        getSetKingaku(xw, srRow, "新株予約権")
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '新株の発行
        xw.WriteStartElement("新株の発行")
        ' A False argument still consumes the line but suppresses output, so cells the section
        ' does not use are skipped without breaking alignment; 新株の発行 writes only 資本金, 新株式申込証拠金,
        ' 資本準備金, 資本剰余金合計, 株主資本合計 and 純資産合計.
        getSetKingaku(xw, srRow, "資本金")
        getSetKingaku(xw, srRow, "新株式申込証拠金")
        getSetKingaku(xw, srRow, "資本準備金")
        getSetKingaku(xw, srRow, "その他資本剰余金", False)
        getSetKingaku(xw, srRow, "資本剰余金合計")
        getSetKingaku(xw, srRow, "利益準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金", False)
        getSetKingaku(xw, srRow, "利益剰余金合計", False)
        getSetKingaku(xw, srRow, "自己株式", False)
        getSetKingaku(xw, srRow, "自己株式申込証拠金", False)
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金", False)
        getSetKingaku(xw, srRow, "繰延ヘッジ損益", False)
        getSetKingaku(xw, srRow, "土地再評価差額金", False)
        getSetKingaku(xw, srRow, "評価と換算差額等合計", False)
        getSetKingaku(xw, srRow, "新株予約権", False)
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '剰余金の配当
        xw.WriteStartElement("剰余金の配当")
        ' 剰余金の配当 writes only 利益準備金, 繰越利益剰余金, 利益剰余金合計, 株主資本合計 and 純資産合計.
        getSetKingaku(xw, srRow, "資本金", False)
        getSetKingaku(xw, srRow, "新株式申込証拠金", False)
        getSetKingaku(xw, srRow, "資本準備金", False)
        getSetKingaku(xw, srRow, "その他資本剰余金", False)
        getSetKingaku(xw, srRow, "資本剰余金合計", False)
        getSetKingaku(xw, srRow, "利益準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金")
        getSetKingaku(xw, srRow, "利益剰余金合計")
        getSetKingaku(xw, srRow, "自己株式", False)
        getSetKingaku(xw, srRow, "自己株式申込証拠金", False)
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金", False)
        getSetKingaku(xw, srRow, "繰延ヘッジ損益", False)
        getSetKingaku(xw, srRow, "土地再評価差額金", False)
        getSetKingaku(xw, srRow, "評価と換算差額等合計", False)
        getSetKingaku(xw, srRow, "新株予約権", False)
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '当期純利益
        xw.WriteStartElement("当期純利益")
        ' 当期純利益 writes only 繰越利益剰余金, 利益剰余金合計, 株主資本合計 and 純資産合計.
        getSetKingaku(xw, srRow, "資本金", False)
        getSetKingaku(xw, srRow, "新株式申込証拠金", False)
        getSetKingaku(xw, srRow, "資本準備金", False)
        getSetKingaku(xw, srRow, "その他資本剰余金", False)
        getSetKingaku(xw, srRow, "資本剰余金合計", False)
        getSetKingaku(xw, srRow, "利益準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金")
        getSetKingaku(xw, srRow, "利益剰余金合計")
        getSetKingaku(xw, srRow, "自己株式", False)
        getSetKingaku(xw, srRow, "自己株式申込証拠金", False)
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金", False)
        getSetKingaku(xw, srRow, "繰延ヘッジ損益", False)
        getSetKingaku(xw, srRow, "土地再評価差額金", False)
        getSetKingaku(xw, srRow, "評価と換算差額等合計", False)
        getSetKingaku(xw, srRow, "新株予約権", False)
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '自己株式の処分
        xw.WriteStartElement("自己株式の処分")
        ' 自己株式の処分 writes only 自己株式, 自己株式申込証拠金, 株主資本合計 and 純資産合計.
        getSetKingaku(xw, srRow, "資本金", False)
        getSetKingaku(xw, srRow, "新株式申込証拠金", False)
        getSetKingaku(xw, srRow, "資本準備金", False)
        getSetKingaku(xw, srRow, "その他資本剰余金", False)
        getSetKingaku(xw, srRow, "資本剰余金合計", False)
        getSetKingaku(xw, srRow, "利益準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金", False)
        getSetKingaku(xw, srRow, "利益剰余金合計", False)
        getSetKingaku(xw, srRow, "自己株式")
        getSetKingaku(xw, srRow, "自己株式申込証拠金")
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金", False)
        getSetKingaku(xw, srRow, "繰延ヘッジ損益", False)
        getSetKingaku(xw, srRow, "土地再評価差額金", False)
        getSetKingaku(xw, srRow, "評価と換算差額等合計", False)
        getSetKingaku(xw, srRow, "新株予約権", False)
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '自由入力欄
        If srPage.Peek > -1 Then
            ' The wrapper is written only when SinPage has at least one character left, so an
            ' empty file yields no 自由入力欄 element.
            xw.WriteStartElement("自由入力欄")
            ' Each pass reads twenty lines: a name from field 1 and nineteen amounts from field 2.
            ' A 40-line file writes two rows, while a 30-line file reaches end of file mid-row and
            ' throws. A trailing blank line counts as content, and its Split has no field 1.
            Do While srPage.Peek > -1
                xw.WriteStartElement("自由入力欄繰り返し")
                ' Every non-empty column is written here; no column is flagged off for free-entry
                ' rows.
                getSetKamoku(xw, srPage, "科目名")
                getSetKingaku(xw, srPage, "資本金")
                getSetKingaku(xw, srPage, "新株式申込証拠金")
                getSetKingaku(xw, srPage, "資本準備金")
                getSetKingaku(xw, srPage, "その他資本剰余金")
                getSetKingaku(xw, srPage, "資本剰余金合計")
                getSetKingaku(xw, srPage, "利益準備金")
                getSetKingaku(xw, srPage, "その他利益剰余金_準備金")
                getSetKingaku(xw, srPage, "その他利益剰余金_積立金")
                getSetKingaku(xw, srPage, "その他利益剰余金_繰越利益剰余金")
                getSetKingaku(xw, srPage, "利益剰余金合計")
                getSetKingaku(xw, srPage, "自己株式")
                getSetKingaku(xw, srPage, "自己株式申込証拠金")
                getSetKingaku(xw, srPage, "株主資本合計")
                getSetKingaku(xw, srPage, "その他有価証券評価差額金")
                getSetKingaku(xw, srPage, "繰延ヘッジ損益")
                getSetKingaku(xw, srPage, "土地再評価差額金")
                getSetKingaku(xw, srPage, "評価と換算差額等合計")
                getSetKingaku(xw, srPage, "新株予約権")
                getSetKingaku(xw, srPage, "純資産合計")
                xw.WriteEndElement()
            Loop
            xw.WriteEndElement()
        End If
        '株主資本以外の項目の当期変動額純額
        xw.WriteStartElement("株主資本以外の項目の当期変動額純額")
        ' This section writes only the valuation columns, 新株予約権 and 純資産合計; the
        ' shareholders' equity columns are read and dropped.
        getSetKingaku(xw, srRow, "資本金", False)
        getSetKingaku(xw, srRow, "新株式申込証拠金", False)
        getSetKingaku(xw, srRow, "資本準備金", False)
        getSetKingaku(xw, srRow, "その他資本剰余金", False)
        getSetKingaku(xw, srRow, "資本剰余金合計", False)
        getSetKingaku(xw, srRow, "利益準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金", False)
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金", False)
        getSetKingaku(xw, srRow, "利益剰余金合計", False)
        getSetKingaku(xw, srRow, "自己株式", False)
        getSetKingaku(xw, srRow, "自己株式申込証拠金", False)
        getSetKingaku(xw, srRow, "株主資本合計", False)
        getSetKingaku(xw, srRow, "その他有価証券評価差額金")
        getSetKingaku(xw, srRow, "繰延ヘッジ損益")
        getSetKingaku(xw, srRow, "土地再評価差額金")
        getSetKingaku(xw, srRow, "評価と換算差額等合計")
        getSetKingaku(xw, srRow, "新株予約権")
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '当期変動額合計
        xw.WriteStartElement("当期変動額合計")
        ' 当期変動額合計 and 当期末残高 write every non-empty column, like 当期首残高.
        getSetKingaku(xw, srRow, "資本金")
        getSetKingaku(xw, srRow, "新株式申込証拠金")
        getSetKingaku(xw, srRow, "資本準備金")
        getSetKingaku(xw, srRow, "その他資本剰余金")
        getSetKingaku(xw, srRow, "資本剰余金合計")
        getSetKingaku(xw, srRow, "利益準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金")
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金")
        getSetKingaku(xw, srRow, "利益剰余金合計")
        getSetKingaku(xw, srRow, "自己株式")
        getSetKingaku(xw, srRow, "自己株式申込証拠金")
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金")
        getSetKingaku(xw, srRow, "繰延ヘッジ損益")
        getSetKingaku(xw, srRow, "土地再評価差額金")
        getSetKingaku(xw, srRow, "評価と換算差額等合計")
        getSetKingaku(xw, srRow, "新株予約権")
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        '当期末残高
        xw.WriteStartElement("当期末残高")
        getSetKingaku(xw, srRow, "資本金")
        getSetKingaku(xw, srRow, "新株式申込証拠金")
        getSetKingaku(xw, srRow, "資本準備金")
        getSetKingaku(xw, srRow, "その他資本剰余金")
        getSetKingaku(xw, srRow, "資本剰余金合計")
        getSetKingaku(xw, srRow, "利益準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_準備金")
        getSetKingaku(xw, srRow, "その他利益剰余金_積立金")
        getSetKingaku(xw, srRow, "その他利益剰余金_繰越利益剰余金")
        getSetKingaku(xw, srRow, "利益剰余金合計")
        getSetKingaku(xw, srRow, "自己株式")
        getSetKingaku(xw, srRow, "自己株式申込証拠金")
        getSetKingaku(xw, srRow, "株主資本合計")
        getSetKingaku(xw, srRow, "その他有価証券評価差額金")
        getSetKingaku(xw, srRow, "繰延ヘッジ損益")
        getSetKingaku(xw, srRow, "土地再評価差額金")
        getSetKingaku(xw, srRow, "評価と換算差額等合計")
        getSetKingaku(xw, srRow, "新株予約権")
        getSetKingaku(xw, srRow, "純資産合計")
        xw.WriteEndElement()

        ' Always returns True; failures surface only as exceptions.
        Return True
    End Function

#Region "Xml出力:汎関数"
    ''' <summary>
    ''' Works like getSetKingaku but reads field 1, the name column; with bWrite False it still
    ''' consumes the line.
    ''' </summary>
    Private Function getSetKamoku(ByRef xw As Xml.XmlWriter, _
                                    ByRef srRow As IO.StreamReader, _
                                    ByVal szCntName As String, _
                             Optional ByVal bWrite As Boolean = True) As Boolean
        Dim szBuf As String = ""

        szBuf = srRow.ReadLine.Split(",")(1)
        If szBuf.Length > 0 And bWrite Then
            xw.WriteElementString(szCntName, szBuf)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads field 2 of the next line, so amount lines need at least three fields: "x,y,1000"
    ''' writes 1000, while "x,y" throws. The text is written without any numeric check, and the line
    ''' is consumed even when bWrite is False or the field is empty.
    ''' </summary>
    Private Function getSetKingaku(ByRef xw As Xml.XmlWriter, _
                                   ByRef srRow As IO.StreamReader, _
                                   ByVal szCntName As String, _
                                   Optional ByVal bWrite As Boolean = True) As Boolean
        Dim szBuf As String = ""

        szBuf = srRow.ReadLine.Split(",")(2)
        If szBuf.Length > 0 And bWrite Then
            xw.WriteElementString(szCntName, szBuf)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Writes a value supplied by the caller instead of reading a line, omitting it when empty; a
    ''' Nothing value throws on Length.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, _
                                ByVal szCntName As String, _
                                ByVal szVal As String) As Boolean
        If szVal.Length > 0 Then
            xw.WriteElementString(szCntName, szVal)
        End If
        Return True
    End Function

#End Region
End Module
