''' <summary>
''' Builds the UTF-8 XML file at szgXmlFname from two Shift_JIS comma-separated files in the temp
''' folder: SinPage.txt holds single values and SinRow.txt holds one record per line. The root "申請書"
''' wraps one form element. Inside it the page file is read in a fixed order: one line for the date,
''' then every row line as a repeated group, then three lines of totals. Any exception propagates
''' after the Finally block closes all three streams.
''' </summary>
Module ModXmlCpdEng
    Public Function makeFenvovexCpdEngXmlFile() As Boolean
        Dim fFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(fFolder)
        Dim fnPage As String = fFolder & "SinPage.txt"
        Dim fnRow As String = fFolder & "SinRow.txt"
        Dim fn As String = szgXmlFname

        Dim srPage As System.IO.StreamReader = Nothing
        Dim srRow As System.IO.StreamReader = Nothing

        Dim xwset As New System.Xml.XmlWriterSettings With {
        .Encoding = System.Text.Encoding.UTF8,
        .Indent = True,
        .IndentChars = vbTab,
        .NewLineOnAttributes = True,
        .NewLineChars = vbLf
    }
        Dim xw As System.Xml.XmlWriter = Nothing
        Try
            srPage = New System.IO.StreamReader(fnPage, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow = New System.IO.StreamReader(fnRow, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(fn, xwset)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("CPD単位を取得した技術者名簿")

            sinPageExport(xw, srPage, srRow)

            xw.WriteEndElement()
            xw.WriteEndElement()

            xw.Flush()
            Return True
        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try
    End Function

    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, szCntName As String) As Boolean
        Dim sz As String = ""
        ' Keeps only field index 1, and an empty value leaves its element out. A line with no
        ' comma, or reading past end of file, throws.
        sz = srPage.ReadLine.Split(","c)(1)
        If sz.Length > 0 Then
            xw.WriteElementString(szCntName, sz)
        End If
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean
        itemExp(xw, srPage, "作成年月日")
        ' The container is opened once, and each row becomes one "繰り返し" child. An empty row file
        ' leaves the container empty.
        xw.WriteStartElement("CPD単位を取得した技術者")
        ' Peek returns -1 at end of stream, and each iteration consumes exactly one line.
        While srRow.Peek() > -1
            sinRowExport(xw, srRow)
        End While
        xw.WriteEndElement()
        ' These three calls read the page lines that follow the date line, in this order.
        itemExp(xw, srPage, "上記技術者が取得したCPD単位の合計")
        itemExp(xw, srPage, "技術職員名簿に記載のある技術職員が取得したCPD単位合計")
        itemExp(xw, srPage, "CPD単位総計")
        Return True
    End Function

    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        Dim sz As String = ""
        Dim flds() As String
        xw.WriteStartElement("CPD単位を取得した技術者繰り返し")
        ' Fields 0 and 1 are ignored and fields 2 to 4 are used. A row with fewer than five fields
        ' throws IndexOutOfRangeException.
        flds = srRow.ReadLine.Split(","c)
        sz = flds(2)
        ' Length counts UTF-16 units, so an 11-character name shows the warning. The full name is
        ' still written.
        If sz.Length > 10 Then
            MsgBox("氏名「" & sz & "」が10文字を超えています。", vbInformation, "XMLファイル出力")
        End If
        xw.WriteElementString("氏名", sz)
        sz = flds(3)
        ' These are written even when empty, so every group keeps the same three children.
        itemExpVal(xw, "生年月日", sz)
        sz = flds(4)
        itemExpVal(xw, "CPD単位", sz)
        xw.WriteEndElement()
        Return True
    End Function

    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function

End Module
