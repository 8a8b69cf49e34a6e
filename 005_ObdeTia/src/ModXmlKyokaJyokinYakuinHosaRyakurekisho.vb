' Converts three Shift_JIS temp text files into one UTF-8 XML form for 常勤役員等を直接に補佐する者の略歴書.
' makeKyokaJyokinYakuinHosaRyakurekishoXmlFile nests 申請書, the form and its repeat element. It
' fills them with single fields from SinPage.txt through itemExp, and with row groups from
' SinRow.txt and SinRow2.txt through the two row exporters, which also read through itemExp. Every
' field consumes the next unread line, so the order of the writes fixes the line order each temp
' file must have.
Imports System.Xml

Module ModXmlKyokaJyokinYakuinHosaRyakurekisho
    Function makeKyokaJyokinYakuinHosaRyakurekishoXmlFile() As Boolean

        Dim szTmpFolder As String
        szTmpFolder = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szTmpFolder)

        Dim szTmpPage As String
        Dim szTmpRow As String
        Dim szTmpRow2 As String
        szTmpPage = szTmpFolder + "SinPage.txt"
        szTmpRow = szTmpFolder + "SinRow.txt"
        szTmpRow2 = szTmpFolder + "SinRow2.txt"

        Dim szXmlFname As String
        Dim srPage As System.IO.StreamReader = Nothing
        Dim srRow As System.IO.StreamReader = Nothing
        Dim srRow2 As System.IO.StreamReader = Nothing
        Dim xmlSetting As XmlWriterSettings
        Dim xmlOut As XmlWriter = Nothing

        szXmlFname = szgXmlFname
        Try
        ' There is no Catch, so a missing temp file or a bad line leaves this function by
        ' exception after Finally closes whatever was opened.
        srPage = New System.IO.StreamReader(szTmpPage, System.Text.Encoding.GetEncoding("shift_jis"))
        srRow = New System.IO.StreamReader(szTmpRow, System.Text.Encoding.GetEncoding("shift_jis"))
        srRow2 = New System.IO.StreamReader(szTmpRow2, System.Text.Encoding.GetEncoding("shift_jis"))
        xmlSetting = New XmlWriterSettings()
        xmlSetting.Encoding = System.Text.Encoding.UTF8
        xmlSetting.Indent = True
        xmlSetting.IndentChars = vbTab
        xmlSetting.NewLineOnAttributes = True
        xmlSetting.NewLineChars = vbLf

        ' Output replaces szgXmlFname. Tab indent and LF endings put each element on its own line.
        xmlOut = XmlWriter.Create(szXmlFname, xmlSetting)

            ' root
            xmlOut.WriteStartElement("申請書")
            xmlOut.WriteStartElement("常勤役員等を直接に補佐する者の略歴書")
            xmlOut.WriteStartElement("常勤役員等を直接に補佐する者の略歴書繰り返し")

            ' general content

            Call itemExp(xmlOut, srPage, "現住所")
            Call itemExp(xmlOut, srPage, "氏名")
            Call itemExp(xmlOut, srPage, "生年月日")
            Call itemExp(xmlOut, srPage, "職名")

            ' 職歴
            xmlOut.WriteStartElement("職歴")

            ' Each pass writes one repeat element for one row of three lines. An empty
            ' file leaves 職歴 empty.
            While srRow.Peek() > -1
                sinRowExportShokureki(xmlOut, srRow)
            End While

            xmlOut.WriteEndElement()

            ' SinPage.txt is read strictly in sequence, so this flag must be its fifth line: after
            ' the four fields above and before 作成年月日 and 作成者, seven lines in all.
            Call itemExp(xmlOut, srPage, "賞罰の有無")

            ' 賞罰
            xmlOut.WriteStartElement("賞罰")

            While srRow2.Peek() > -1
                sinRowExportShobatu(xmlOut, srRow2)
            End While

            xmlOut.WriteEndElement()


            Call itemExp(xmlOut, srPage, "作成年月日")
            Call itemExp(xmlOut, srPage, "作成者")

            ' close root
            xmlOut.WriteEndElement()
            ' With the close above, these pop the repeat element, the form and 申請書 in that order,
            ' matching the three opens.
            xmlOut.WriteEndElement()
            xmlOut.WriteEndElement()

            xmlOut.Flush()
            Return True
        Finally
            ' 後処理（実行されます）
            If xmlOut IsNot Nothing Then xmlOut.Close()
            ' The writer closes first. Each reader is tested for Nothing because a failure while
            ' opening leaves the later ones unassigned.
            If srRow2 IsNot Nothing Then srRow2.Close()
            If srRow IsNot Nothing Then srRow.Close()
            If srPage IsNot Nothing Then srPage.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes the text between the first and second comma as element szCntName, so "a,b,c" gives
    ''' "b". A line with no comma throws IndexOutOfRangeException, and reading past the end throws
    ''' because ReadLine returns Nothing.
    ''' </summary>
    Private Function itemExp(ByRef xw As XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean

        Dim sp() As String
        Dim szCnt As String
        szCnt = ""

        sp = srPage.ReadLine.Split(",")
        szCnt = sp(1)

        ' element start
        xw.WriteElementString(szCntName, szCnt)


        Return True
    End Function

    ' 職歴 fileの書き込み
    Private Function sinRowExportShokureki(ByRef xw As Xml.XmlWriter,
                                ByRef srRow As System.IO.StreamReader) As Boolean
        ' The caller's loop has already checked Peek, so each row reads three lines. SinRow.txt
        ' therefore needs a multiple of three lines, and 6 lines yield two repeat elements.
        xw.WriteStartElement("常勤役員等を直接に補佐する者の略歴書_職歴繰り返し")

        If srRow.Peek() > -1 Then
            itemExp(xw, srRow, "期間_自")
            itemExp(xw, srRow, "期間_至")
            itemExp(xw, srRow, "従事した職務内容")
        End If

        xw.WriteEndElement()      ' end of 職歴 loop 1

        Return True
    End Function

    ' 賞罰 fileの書き込み
    Private Function sinRowExportShobatu(ByRef xw As Xml.XmlWriter,
                                ByRef srRow As System.IO.StreamReader) As Boolean

        ' Reads two lines per row, so SinRow2.txt needs an even line count. An empty file leaves
        ' 賞罰 with no children.
        xw.WriteStartElement("常勤役員等を直接に補佐する者の略歴書_賞罰繰り返し")

        If srRow.Peek() > -1 Then
            itemExp(xw, srRow, "年月日")
            itemExp(xw, srRow, "賞罰の内容")
        End If
        xw.WriteEndElement()      ' end of 賞罰 loop 2

        Return True
    End Function

End Module
