''' <summary>
''' Converts two comma-separated Shift_JIS text files from the temporary folder into one XML
''' document of construction amounts per business year. SinPage.txt holds, per page, a year count, a
''' row count and two header values; SinRow.txt holds every amount line in the exact order the
''' export reads them. Each line is split on commas and only its second field is kept, as the text
''' of an element whose name comes from the code. The two readers advance in lockstep, so a missing
''' or extra line in either file shifts every later value.
''' </summary>
Module ModXmlKyokaChoku3
    '許可_直前3年の各事業年度における工事施工金額
    Public Function makeKyokaChoku3XmlFile() As Boolean
        ' Returns True only after the document is written and flushed; with no Catch, a failure
        ' propagates as an exception after the Finally closes whatever was opened.
        makeKyokaChoku3XmlFile = False

        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(szTmpFolder)
        Dim szSinPageFname As String = szTmpFolder & "SinPage.txt"
        Dim szSinRowFname As String = szTmpFolder & "SinRow.txt"

        Dim szOutFname As String = ModMain.szgXmlFname
        Dim srPage As System.IO.StreamReader = Nothing
        Dim srRow As System.IO.StreamReader = Nothing

        Dim xws As System.Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            srPage = New System.IO.StreamReader(szSinPageFname, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow = New System.IO.StreamReader(szSinRowFname, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(szOutFname, xws)

            xw.WriteStartElement("申請書")

            xw.WriteStartElement("直前3年の各事業年度における工事施工金額")
            'ページ内　行の繰り返し
            While srPage.Peek > -1
                ' Each pass consumes one four-line page block, so the loop ends when the page file
                ' runs out; lines left over in the row file are not checked.
                Call pageExport(xw, srPage, srRow)
            End While
            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.Flush()
            makeKyokaChoku3XmlFile = True

        Finally
            ' Each stream is tested because an earlier constructor may have thrown before the
            ' later ones were assigned.
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try

    End Function
    Private Function pageExport(ByRef xw As System.Xml.XmlWriter,
                                ByRef srPage As System.IO.StreamReader,
                                ByRef srRow As System.IO.StreamReader) As Boolean
        Dim i As Long = 0
        Dim j As Long = 0
        Dim lngJigyoNenCnt As Long = 0         '年度数
        Dim lngRowCnt As Long = 0               '行数

        ' A line such as "x,3" gives 3; a non-numeric field throws InvalidCastException, a line
        ' without a comma throws IndexOutOfRangeException.
        lngJigyoNenCnt = CType(srPage.ReadLine.Split(CChar(","))(1), Integer)
        lngRowCnt = CType(srPage.ReadLine.Split(CChar(","))(1), Integer)

        Call getSetContent(xw, srPage, "税込又は税抜の別")
        Call getSetContent(xw, srPage, "単位")

        xw.WriteStartElement("事業年度")
        'ページ内　行の繰り返し
        ''''''''''''''''''''''''''''''''''''''''
        For i = 1 To lngJigyoNenCnt

            ' Each year needs 11 fixed row lines plus 5 per construction type, so 3 years and 2
            ' types read 3 × (11 + 10) = 63 lines.
            xw.WriteStartElement("事業年度繰り返し")
            Call getSetContent(xw, srRow, "事業年度")
            Call getSetContent(xw, srRow, "事業年度_自")
            Call getSetContent(xw, srRow, "事業年度_至")

            Call getSetContent(xw, srRow, "その他の工事の施工金額_元請_公共")
            Call getSetContent(xw, srRow, "その他の工事の施工金額_元請_民間")
            Call getSetContent(xw, srRow, "その他の工事の施工金額_下請")
            Call getSetContent(xw, srRow, "その他の工事の施工金額_計")

            Call getSetContent(xw, srRow, "合計_元請_公共")
            Call getSetContent(xw, srRow, "合計_元請_民間")
            Call getSetContent(xw, srRow, "合計_下請")
            Call getSetContent(xw, srRow, "合計_計")

            xw.WriteStartElement("許可に係る建設工事の施工金額")
            ' A row count of 0 still writes an empty 施工金額 container.
            For j = 1 To lngRowCnt
                xw.WriteStartElement("許可に係る建設工事の施工金額繰り返し")
                Call getSetContent(xw, srRow, "建設工事の種類")
                Call getSetContent(xw, srRow, "許可に係る建設工事の施工金額_元請_公共")
                Call getSetContent(xw, srRow, "許可に係る建設工事の施工金額_元請_民間")
                Call getSetContent(xw, srRow, "許可に係る建設工事の施工金額_下請")
                Call getSetContent(xw, srRow, "許可に係る建設工事の施工金額_計")

                xw.WriteEndElement() 'ページ内　行の繰り返し
            Next
            ' These close the 施工金額 container and then the 事業年度繰り返し entry.
            xw.WriteEndElement() 'ページ内　行の繰り返し
            xw.WriteEndElement() 'ページ内　行の繰り返し

        Next
        '''''''''''''''''''''''''''''''''''''''''
        xw.WriteEndElement()

        pageExport = True
    End Function
    Private Function getSetContent(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader,
                             ByVal szCntName As String,
                             Optional ByVal bWrite As Boolean = True) As Boolean
        Dim szRecLine As String = ""
        Dim vtItems() As String = {}
        Dim szCntVal As String = ""

        ' Reads exactly one line per call; at end of file ReadLine returns Nothing and Split
        ' throws. The first field is never compared with szCntName, so position alone decides
        ' which element receives the value.
        szRecLine = srRow.ReadLine
        vtItems = szRecLine.Split(CChar(","))
        szCntVal = vtItems(1)
        ' With bWrite False the line is still consumed, keeping the reader aligned without output.
        If bWrite = True Then
            xw.WriteElementString(szCntName, szCntVal)
        End If

        getSetContent = True
    End Function

End Module
