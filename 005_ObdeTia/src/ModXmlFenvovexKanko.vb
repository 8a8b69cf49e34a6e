' Produces the 申請書/工事種類別完成工事高工事種類別元請完成工事高 XML from two Shift_JIS files in the temporary folder.
' SinPage.txt gives single values one per line, and SinRow.txt gives the per-trade table rows.
' sinPageExport interleaves them: first ten page lines, then the whole row file, then the
' remaining fourteen page lines, so both files are consumed strictly in sequence. The row file
' starts with one line carrying the VE special-case value, followed by data rows that
' sinRow4Export packs into groups of four. All three streams are opened inside the Try, so the
' Finally closes whichever were created.
Option Strict Off
Option Explicit On

Module ModXmlFenvovexKanko
    Public Function makeFenvovexKankoXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        Dim szTmp As String
        AppendBackslash(szTmpFolder)

        Dim szSinPage As String = szTmpFolder & "SinPage.txt"
        Dim szSinRow As String = szTmpFolder & "SinRow.txt"
        Dim szXmlFile As String = szgXmlFname
        Dim srSinPage As System.IO.StreamReader = Nothing
        Dim srSinRow As System.IO.StreamReader = Nothing
        Dim xwXmlFile As System.Xml.XmlWriter = Nothing
        Try
            srSinPage = New System.IO.StreamReader(szSinPage, System.Text.Encoding.GetEncoding("shift_jis"))
            srSinRow = New System.IO.StreamReader(szSinRow, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim xwXmlSet As New System.Xml.XmlWriterSettings()
            xwXmlSet.Encoding = System.Text.Encoding.UTF8
            xwXmlSet.Indent = True
            xwXmlSet.IndentChars = ControlChars.Tab
            xwXmlSet.NewLineOnAttributes = True
            xwXmlSet.NewLineChars = Chr(10)
            xwXmlFile = System.Xml.XmlWriter.Create(szXmlFile, xwXmlSet)
            xwXmlFile.WriteStartElement("申請書")

            xwXmlFile.WriteStartElement("工事種類別完成工事高工事種類別元請完成工事高")


            ' With an empty SinPage.txt only the two wrapper elements are written and SinRow.txt
            ' is not read at all.
            If srSinPage.Peek > -1 Then
                sinPageExport(xwXmlFile, srSinPage, srSinRow)
            End If


            xwXmlFile.WriteEndElement() '工事種類別完成工事高工事種類別元請完成工事高 End

            xwXmlFile.WriteEndElement() '申請書 End

            xwXmlFile.Flush()
            ' Returning inside the Try still runs the Finally, so the writer is flushed and closed
            ' before the caller sees True.
            Return True
        Finally
            If xwXmlFile IsNot Nothing Then xwXmlFile.Close()
            If srSinRow IsNot Nothing Then srSinRow.Close()
            If srSinPage IsNot Nothing Then srSinPage.Close()
        End Try
    End Function

    ''' <summary>
    ''' The next line of srPage becomes the element text from its field 1, with later fields
    ''' discarded. A missing line or a line without a comma throws.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean
        xw.WriteElementString(szCntName, srPage.ReadLine.Split(","c)(1))
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, _
                                   ByRef srPage As System.IO.StreamReader, _
                                   ByRef srRow As System.IO.StreamReader) As Boolean

        itemExp(xw, srPage, "前審査対象事業年度又は前審査対象事業年度及び前々審査対象事業年度_自")
        itemExp(xw, srPage, "前審査対象事業年度又は前審査対象事業年度及び前々審査対象事業年度_至")
        itemExp(xw, srPage, "前審査対象事業年度_自")
        itemExp(xw, srPage, "前審査対象事業年度_至")
        itemExp(xw, srPage, "前々審査対象事業年度_自")
        itemExp(xw, srPage, "前々審査対象事業年度_至")
        itemExp(xw, srPage, "審査対象事業年度_自")
        itemExp(xw, srPage, "審査対象事業年度_至")
        itemExp(xw, srPage, "計算基準の区分")
        itemExp(xw, srPage, "審査対象事業年度_備考")
        '元請完成工事高_建設工事の種類 仮CSVを作って繰り返し
        xw.WriteStartElement("完成工事高元請完成工事高")
        Dim szVe As String = ""

        '1行目は契約後VEに係る完成工事高の評価の特例のみ
        szVe = srRow.ReadLine.Split(","c)(1)
        '以降4行ごとに1つの完成工事高元請完成工事高繰り返し
        Do While srRow.Peek > -1
            xw.WriteStartElement("完成工事高元請完成工事高繰り返し")
            sinRow4Export(xw, srRow, szVe)
            xw.WriteEndElement() '完成工事高元請完成工事高繰り返し End
        Loop
        xw.WriteEndElement() '完成工事高元請完成工事高 End

        ' These page lines continue from where the first ten left off, so the length of the row
        ' file does not change which page line feeds which element.
        itemExp(xw, srPage, "その他_完成工事高_前審査対象事業年度及び前々審査対象事業年度")
        itemExp(xw, srPage, "その他_完成工事高計算表_前審査対象事業年度")
        itemExp(xw, srPage, "その他_完成工事高計算表_前々審査対象事業年度")
        itemExp(xw, srPage, "その他_元請完成工事高_前審査対象事業年度及び前々審査対象事業年度")
        itemExp(xw, srPage, "その他_元請完成工事高計算表_前審査対象事業年度")
        itemExp(xw, srPage, "その他_元請完成工事高計算表_前々審査対象事業年度")
        itemExp(xw, srPage, "その他_完成工事高_審査対象事業年度")
        itemExp(xw, srPage, "その他_完成工事高_審査対象事業年度_備考")
        itemExp(xw, srPage, "その他_元請完成工事高_審査対象事業年度")
        itemExp(xw, srPage, "その他_元請完成工事高_審査対象事業年度_備考")
        itemExp(xw, srPage, "合計_完成工事高_前審査対象事業年度及び前々審査対象事業年度")
        itemExp(xw, srPage, "合計_元請完成工事高_前審査対象事業年度及び前々審査対象事業年度")
        itemExp(xw, srPage, "合計_完成工事高_審査対象事業年度")
        itemExp(xw, srPage, "合計_元請完成工事高_審査対象事業年度")

        Return True

    End Function

    ''' <summary>
    ''' Writes up to four row elements inside one 建設工事の種類, stopping early at end of file, then adds
    ''' the VE value as a sibling after it. The counter is local, so each call starts a fresh group
    ''' of four.
    ''' </summary>
    Private Function sinRow4Export(ByRef xw As System.Xml.XmlWriter, _
                                   ByRef srRow As System.IO.StreamReader, _
                                   ByVal szVe As String) As Boolean
        Dim i As Long = 0
        xw.WriteStartElement("建設工事の種類")


        Do While (srRow.Peek > -1 And i < 4)
            '建設工事の種類繰り返し
            sinRowExport(xw, srRow)
            i += 1
        Loop

        xw.WriteEndElement() '建設工事の種類 End

        xw.WriteElementString("契約後VEに係る完成工事高の評価の特例", szVe)

    End Function

    ''' <summary>
    ''' Maps fields 2 to 12 of one row by position while fields 0 and 1 are skipped, so each row
    ''' needs at least 13 fields or the indexing throws.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, _
                                  ByRef srRow As System.IO.StreamReader) As Boolean

        Dim szTmp As String = ""

        xw.WriteStartElement("工事種類別完成工事高工事種類別元請完成工事高_建設工事の種類繰り返し")

        Dim sr(-1) As String
        sr = srRow.ReadLine.Split(","c)

        szTmp = sr(2) '業種コード
        itemExpVal(xw, "業種コード", szTmp)

        szTmp = sr(3) '完成工事高
        itemExpVal(xw, "完成工事高_前審査対象事業年度及び前々審査対象事業年度", szTmp)

        szTmp = sr(4) '完成工事高計算表
        itemExpVal(xw, "完成工事高計算表_前審査対象事業年度", szTmp)

        szTmp = sr(5) '完成工事高計算表
        itemExpVal(xw, "完成工事高計算表_前々審査対象事業年度", szTmp)

        szTmp = sr(6) '元請完成工事高
        itemExpVal(xw, "元請完成工事高_前審査対象事業年度及び前々審査対象事業年度", szTmp)

        szTmp = sr(7) '元請完成工事高計算表
        itemExpVal(xw, "元請完成工事高計算表_前審査対象事業年度", szTmp)

        szTmp = sr(8) '元請完成工事高計算表
        itemExpVal(xw, "元請完成工事高計算表_前々審査対象事業年度", szTmp)

        szTmp = sr(9) '完成工事高
        itemExpVal(xw, "完成工事高_審査対象事業年度", szTmp)

        szTmp = sr(10)
        itemExpVal(xw, "完成工事高_審査対象事業年度_備考", szTmp)

        szTmp = sr(11)
        itemExpVal(xw, "元請完成工事高_審査対象事業年度", szTmp)

        szTmp = sr(12)
        itemExpVal(xw, "元請完成工事高_審査対象事業年度_備考", szTmp)

        xw.WriteEndElement() ' End

        Return True

    End Function

    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function
End Module
