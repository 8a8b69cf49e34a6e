''' <summary>
''' Builds a UTF-8 XML file at szgXmlFname from the comma-separated SinPage.txt in the temp folder,
''' which is read as Shift_JIS. The root "申請書" wraps a single form element, and sinPageExport fills
''' that element from the page file, one line per child element. The order of the item calls must
''' match the order of lines in the page file. There is no Catch, so a read or parse error
''' propagates to the caller, and True is returned only after the whole document has been written
''' and flushed.
''' </summary>
Module ModXmlCcus
    Public Function makeFenvovexCcusXmlFile() As Boolean
        Dim fFolder As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(fFolder)
        Dim fnPage As String = fFolder & "SinPage.txt"
        Dim fnRow As String = fFolder & "SinRow.txt"
        Dim fn As String = szgXmlFname

        Dim srPage As System.IO.StreamReader = Nothing
        Dim srRow As System.IO.StreamReader = Nothing

        ' Output is tab-indented with LF line endings. No attributes are written, so
        ' NewLineOnAttributes has no visible effect here.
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
            xw.WriteStartElement("建設工事に従事する者の就業履歴を蓄積するために必要な措置を実施した旨の誓約書及び情報共有に関する同意書")

            sinPageExport(xw, srPage, srRow)

            ' The two end calls close the form element and then the root, in the reverse order of
            ' the start calls.
            xw.WriteEndElement()
            xw.WriteEndElement()

            xw.Flush()
            Return True
        Finally
            ' Readers and writer are closed in the reverse order of opening. The null checks cover
            ' a failure partway: if SinRow.txt cannot be opened, only srPage is closed.
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try
    End Function

    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, szCntName As String) As Boolean
        Dim sz As String = ""
        ' Keeps only field index 1, so "申請先,ABC" yields "ABC". A line with no comma throws
        ' IndexOutOfRangeException, and reading past end of file returns Nothing, so Split then
        ' throws.
        sz = srPage.ReadLine.Split(","c)(1)
        ' An empty field leaves its element out entirely. The line is still consumed, so later
        ' items stay aligned with their lines.
        If sz.Length > 0 Then
            xw.WriteElementString(szCntName, sz)
        End If
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean
        ' Each call consumes exactly one page line, so these thirteen lines must appear in this
        ' order in the page file.
        itemExp(xw, srPage, "実施期間_自")
        itemExp(xw, srPage, "実施期間_至")
        itemExp(xw, srPage, "申請先")
        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "建設キャリアアップシステム事業者ID")
        itemExp(xw, srPage, "申請者1")
        itemExp(xw, srPage, "申請者2")
        itemExp(xw, srPage, "申請者3")
        itemExp(xw, srPage, "申請区分")
        itemExp(xw, srPage, "措置実施工事")
        itemExp(xw, srPage, "措置未実施工事_軽微な工事")
        itemExp(xw, srPage, "措置未実施工事_災害応急対策")
        itemExp(xw, srPage, "合計")
        Return True
    End Function

    ''' <summary>
    ''' Unlike itemExp, this writes the element even when the value is empty.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function

End Module
