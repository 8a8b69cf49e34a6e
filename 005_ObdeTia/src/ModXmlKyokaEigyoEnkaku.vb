''' <summary>
''' Builds the XML for the business history form from four Shift-JIS files in the temp folder.
''' SinPage.txt supplies two single values, and SinRow.txt, SinRow2.txt and SinRow3.txt each supply
''' a list of any length. The main function writes the sections in a fixed order, using
''' getSetContent for the single values and one list helper per row file. Each helper loops until
''' its reader is exhausted and reads two lines per entry, a date and then a description.
''' getSetContent writes the second comma field of each line.
''' </summary>
Module ModXmlKyokaEigyoEnkaku
    '許可_営業の沿革
    Public Function makeKyokaEigyoEnkakuXmlFile() As Boolean
        makeKyokaEigyoEnkakuXmlFile = False

        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(szTmpFolder)
        Dim szSinPageFname As String = szTmpFolder & "SinPage.txt"

        Dim szSinRow1Fname As String = szTmpFolder & "SinRow.txt"
        Dim szSinRow2Fname As String = szTmpFolder & "SinRow2.txt"
        Dim szSinRow3Fname As String = szTmpFolder & "SinRow3.txt"

        Dim szOutFname As String = ModMain.szgXmlFname
        Dim srPage As System.IO.StreamReader = Nothing
        Dim srRow1 As System.IO.StreamReader = Nothing
        Dim srRow2 As System.IO.StreamReader = Nothing
        Dim srRow3 As System.IO.StreamReader = Nothing

        Dim xws As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            ' All four readers are opened before the writer is created, so a missing input throws
            ' before the output file is created or replaced.
            srPage = New System.IO.StreamReader(szSinPageFname, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow1 = New System.IO.StreamReader(szSinRow1Fname, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow2 = New System.IO.StreamReader(szSinRow2Fname, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow3 = New System.IO.StreamReader(szSinRow3Fname, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(szOutFname, xws)

            xw.WriteStartElement("申請書")

            xw.WriteStartElement("営業の沿革")
            '繰り返し
            xw.WriteStartElement("営業の沿革繰り返し")

            ' Each section wrapper is written even when its row file is empty, giving an empty
            ' element.
            xw.WriteStartElement("創業以後の沿革")
            Call sogyoIgoEnkaku(xw, srRow1)
            xw.WriteEndElement()
            ' Values come by line order and names by call order, so these two flag reads must stay
            ' in this order.
            Call getSetContent(xw, srPage, "登録及び許可なし")
            xw.WriteStartElement("建設業の登録及び許可の状況")
            Call kensetugyoTorokuKyokaJyokyo(xw, srRow2)
            xw.WriteEndElement()
            Call getSetContent(xw, srPage, "賞罰の有無")
            xw.WriteStartElement("賞罰")
            Call shobatu(xw, srRow3)
            xw.WriteEndElement()
            xw.WriteEndElement() '繰り返し
            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.Flush()
            makeKyokaEigyoEnkakuXmlFile = True

        Finally
            ' Each Close is guarded because any of the opens above may have thrown before its
            ' variable was set.
            If xw IsNot Nothing Then xw.Close()
            If srRow3 IsNot Nothing Then srRow3.Close()
            If srRow2 IsNot Nothing Then srRow2.Close()
            If srRow1 IsNot Nothing Then srRow1.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try

    End Function
    '賞罰
    Private Sub shobatu(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader)
        'ページ内　行の繰り返し
        While srRow.Peek > -1
            xw.WriteStartElement("営業の沿革_賞罰繰り返し")
            Call getSetContent(xw, srRow, "年月日")
            Call getSetContent(xw, srRow, "賞罰の内容")
            xw.WriteEndElement()
        End While
    End Sub
    '許可_建設業の登録及び許可の状況
    Private Sub kensetugyoTorokuKyokaJyokyo(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader)
        'ページ内　行の繰り返し
        While srRow.Peek > -1
            xw.WriteStartElement("建設業の登録及び許可の状況繰り返し")
            Call getSetContent(xw, srRow, "年月日")
            Call getSetContent(xw, srRow, "建設業の登録及び許可の状況の内容")
            xw.WriteEndElement()
        End While
    End Sub
    '　創業以後の沿革繰り返し
    Private Sub sogyoIgoEnkaku(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader)
        'ページ内　行の繰り返し
        While srRow.Peek > -1
            xw.WriteStartElement("創業以後の沿革繰り返し")
            Call getSetContent(xw, srRow, "年月日")
            Call getSetContent(xw, srRow, "創業以後の沿革の内容")
            xw.WriteEndElement()
        End While
    End Sub

    ''' <summary>
    ''' Consumes one line and takes field 1 of its comma split. With bWrite False the line is
    ''' skipped without output, though every call here uses the default of True.
    ''' </summary>
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader,
                             ByVal szCntName As String,
                             Optional ByVal bWrite As Boolean = True) As Boolean
        Dim szRecLine As String = ""
        Dim vtItems() As String = {}
        Dim szCntVal As String = ""

        ' A line with no comma makes vtItems(1) throw, and Nothing past end of file makes Split
        ' throw.
        szRecLine = srRow.ReadLine
        vtItems = szRecLine.Split(CChar(","))
        szCntVal = vtItems(1)
        If bWrite = True Then
            xw.WriteElementString(szCntName, szCntVal)
        End If

        getSetContent = True
    End Function

End Module
