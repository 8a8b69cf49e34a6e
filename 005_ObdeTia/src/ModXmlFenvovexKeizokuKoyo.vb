' Produces the 申請書/継続雇用制度の適用を受けている技術職員名簿 XML from two Shift_JIS files in the temporary folder.
' SinPage.txt supplies seven header values, one per line in call order. Every line of SinRow.txt
' becomes one 継続雇用制度の適用を受けている技術職員繰り返し record inside a single list element. All streams are opened
' inside the Try, so the Finally closes whichever exist, even when a short line makes the indexing
' throw.
Option Strict Off
Option Explicit On

Module ModXmlFenvovexKeizokuKoyo

    Public Function makeFenvovexKeizokuKoyoXmlFile() As Boolean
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

            xwXmlFile.WriteStartElement("継続雇用制度の適用を受けている技術職員名簿")

            sinPageExport(xwXmlFile, srSinPage, srSinRow)

            xwXmlFile.WriteEndElement() '継続雇用制度の適用を受けている技術職員名簿 End

            xwXmlFile.WriteEndElement() '申請書 End

            xwXmlFile.Flush()
            Return True
        Finally
            If xwXmlFile IsNot Nothing Then xwXmlFile.Close()
            If srSinRow IsNot Nothing Then srSinRow.Close()
            If srSinPage IsNot Nothing Then srSinPage.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes field 1 of the next page line and drops any later fields. A missing line or a line
    ''' without a comma throws.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean
        xw.WriteElementString(szCntName, srPage.ReadLine.Split(","c)(1))
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, _
                                   ByRef srPage As System.IO.StreamReader, _
                                   ByRef srRow As System.IO.StreamReader) As Boolean

        ' The seven header lines are read in this fixed order, so SinPage.txt must list them the
        ' same way. Any lines after them are ignored.
        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "申請先")
        itemExp(xw, srPage, "住所")
        itemExp(xw, srPage, "商号又は名称")
        itemExp(xw, srPage, "代表者氏名")
        itemExp(xw, srPage, "代理人1")
        itemExp(xw, srPage, "代理人2")

        xw.WriteStartElement("継続雇用制度の適用を受けている技術職員")


        ' An empty SinRow.txt still produces the list element, just with no records.
        Do While srRow.Peek > -1
            '継続雇用制度の適用を受けている技術職員
            sinRowExport(xw, srRow)
        Loop

        xw.WriteEndElement() '継続雇用制度の適用を受けている技術職員 End
        Return True
    End Function

    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, _
                                  ByRef srRow As System.IO.StreamReader) As Boolean

        xw.WriteStartElement("継続雇用制度の適用を受けている技術職員繰り返し")

        Dim szTmp As String = ""

        Dim sr(-1) As String
        ' Only fields 2, 3 and 4 are used, so each row needs at least five comma-separated fields.
        sr = srRow.ReadLine.Split(","c)

        szTmp = sr(2)
        itemExpVal(xw, "通番", szTmp)

        szTmp = sr(3)
        ' A name longer than 10 characters gets an information box but is written unchanged, and
        ' processing continues with the next field.
        If szTmp.Length() > 10 Then
            MsgBox("氏名「" & szTmp & "」が10文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("氏名", szTmp)

        szTmp = sr(4)
        itemExpVal(xw, "生年月日", szTmp)

        xw.WriteEndElement() '継続雇用制度の適用を受けている技術職員繰り返し End
        Return True
    End Function


    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function

End Module
