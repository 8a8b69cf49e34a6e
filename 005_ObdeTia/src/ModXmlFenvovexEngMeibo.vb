' Converts the comma-separated rows of SinRow.txt in the temporary folder into an XML file at
' szgXmlFname. Its root 申請書 holds 技術職員名簿, which holds 技術職員, which holds one 技術職員繰り返し per input
' line. makeFenvovexEngMeiboXmlFile opens the Shift_JIS reader and the UTF-8 writer, sinPageExport
' loops until the reader reaches end of stream, and sinRowExport turns one line into one record by
' field position. Both streams are closed in the Finally block even when a row throws.
Option Strict Off
Option Explicit On

Module ModXmlFenvovexEngMeibo
    Public Function makeFenvovexEngMeiboXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        Dim szTmp As String
        AppendBackslash(szTmpFolder)

        Dim szSinPage As String = szTmpFolder & "SinPage.txt"
        Dim szSinRow As String = szTmpFolder & "SinRow.txt"
        Dim szXmlFile As String = szgXmlFname
        ' The reader is created before the Try, so a missing SinRow.txt throws here before any XML
        ' file is created.
        Dim srSinRow As New System.IO.StreamReader(szSinRow, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xwXmlSet As New System.Xml.XmlWriterSettings()
        xwXmlSet.Encoding = System.Text.Encoding.UTF8
        xwXmlSet.Indent = True
        xwXmlSet.IndentChars = ControlChars.Tab
        xwXmlSet.NewLineOnAttributes = True
        ' Output uses tab indentation and bare LF line breaks whatever the platform newline is.
        xwXmlSet.NewLineChars = Chr(10)
        Dim xwXmlFile As System.Xml.XmlWriter = Nothing
        Try
            xwXmlFile = System.Xml.XmlWriter.Create(szXmlFile, xwXmlSet)
            xwXmlFile.WriteStartElement("申請書")

            xwXmlFile.WriteStartElement("技術職員名簿")

            sinPageExport(xwXmlFile, srSinRow)

            xwXmlFile.WriteEndElement() '技術職員名簿 End

            xwXmlFile.WriteEndElement() '申請書 End

            xwXmlFile.Flush()
        Finally
            If xwXmlFile IsNot Nothing Then xwXmlFile.Close()
            srSinRow.Close()
        End Try
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, _
                                   ByRef srRow As System.IO.StreamReader) As Boolean

        xw.WriteStartElement("技術職員")


        ' Peek returns -1 at end of stream, so an empty SinRow.txt still yields an empty 技術職員
        ' element.
        Do While srRow.Peek > -1
            '技術職員
            sinRowExport(xw, srRow)
        Loop

        xw.WriteEndElement()
        Return True
    End Function

    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, _
                                  ByRef srRow As System.IO.StreamReader) As Boolean
        Dim szTmp As String = ""

        xw.WriteStartElement("技術職員繰り返し")

        Dim sr(-1) As String
        ' Fields 0 and 1 of each line are never read and values start at index 2, so every line
        ' needs at least 18 comma-separated fields or the indexing below throws. Split keeps empty
        ' fields, so blank values still hold their positions.
        sr = srRow.ReadLine.Split(","c)

        szTmp = sr(2)
        itemExpVal(xw, "新規掲載者", szTmp)

        szTmp = sr(3)
        itemExpVal(xw, "継続雇用の有無", szTmp)

        szTmp = sr(4)
        itemExpVal(xw, "技能者", szTmp)

        szTmp = sr(5)
        ' An over-long name only shows an information box and the value is still written
        ' unchanged. Length counts UTF-16 characters, so an 11-character name triggers the message
        ' and a 10-character one does not.
        If szTmp.Length() > 10 Then
            MsgBox("氏名「" & szTmp & "」が10文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("氏名", szTmp)

        szTmp = sr(6)
        itemExpVal(xw, "生年月日", szTmp)

        szTmp = sr(7)
        itemExpVal(xw, "審査基準日現在の満年齢", szTmp)

        szTmp = sr(8)
        itemExpVal(xw, "業種コード1", szTmp)

        szTmp = sr(9)
        itemExpVal(xw, "有資格区分コード1", szTmp)

        szTmp = sr(10)
        itemExpVal(xw, "資格番号等1", szTmp)

        szTmp = sr(11)
        itemExpVal(xw, "講習受講1", szTmp)

        szTmp = sr(12)
        itemExpVal(xw, "業種コード2", szTmp)

        szTmp = sr(13)
        itemExpVal(xw, "有資格区分コード2", szTmp)

        szTmp = sr(14)
        itemExpVal(xw, "資格番号等2", szTmp)

        szTmp = sr(15)
        itemExpVal(xw, "講習受講2", szTmp)

        szTmp = sr(16)
        ' Same warn-and-continue rule, here with a limit of 255 characters.
        If szTmp.Length() > 255 Then
            MsgBox("監理技術者資格者証交付番号「" & szTmp & "」が255文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("監理技術者資格者証交付番号", szTmp)

        szTmp = sr(17)
        itemExpVal(xw, "CPD単位取得数", szTmp)

        xw.WriteEndElement()

        Return True

    End Function


    ''' <summary>
    ''' Writes one text-only element, with XmlWriter escaping any markup characters in the value.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True
    End Function

End Module
