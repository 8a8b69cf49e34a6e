''' <summary>
''' Builds the UTF-8 XML file at szgXmlFname from SinPage.txt and SinRow.txt in the temp folder,
''' both read as Shift_JIS. The root "申請書" wraps "技能者名簿". That element holds one value from the page
''' file, then a "技能者" container with one repeated group per row line. Only the first page line is
''' read. Exceptions propagate after the Finally block closes the writer and both readers.
''' </summary>
Module ModXmlGinoMeibo
    Public Function makeFenvovexGinoMeiboXmlFile() As Boolean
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
            xw.WriteStartElement("技能者名簿")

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
        ' Keeps field index 1. Unlike the other page readers, this writes the element even when
        ' the value is empty, so the date element is always present.
        sz = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, sz)
        Return True
    End Function


    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean

        itemExp(xw, srPage, "作成年月日")
        ' The container is opened once before the loop. An empty row file leaves it with no
        ' children.
        xw.WriteStartElement("技能者")
        ' Peek returns -1 at end of stream, and each call consumes one line.
        While srRow.Peek() > -1
            sinRowExport(xw, srRow)
        End While
        xw.WriteEndElement()

        Return True
    End Function

    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        xw.WriteStartElement("技能者繰り返し")
        Dim sz As String = ""
        Dim flds() As String
        ' Fields 0 and 1 are ignored and fields 2 to 6 are used. A row with fewer than seven
        ' fields throws IndexOutOfRangeException.
        flds = srRow.ReadLine.Split(","c)
        sz = flds(2)
        ' For example, an 11-character name shows the warning but is still written in full.
        If sz.Length > 10 Then
            MsgBox("氏名「" & sz & "」が10文字を超えています。", vbInformation, "XMLファイル出力")
        End If
        xw.WriteElementString("氏名", sz)
        sz = flds(3)
        ' These are written even when empty, so each group always has five children in this order.
        itemExpVal(xw, "生年月日", sz)
        sz = flds(4)
        itemExpVal(xw, "評価日", sz)
        sz = flds(5)
        itemExpVal(xw, "レベル向上の有無", sz)
        sz = flds(6)
        itemExpVal(xw, "控除対象", sz)
        ' Closes this row's group so the next row starts a sibling group.
        xw.WriteEndElement()
        Return True
    End Function

    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function
End Module
