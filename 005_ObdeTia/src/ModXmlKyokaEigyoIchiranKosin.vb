''' <summary>
''' Writes the XML for the updated sales office list. Five whole lines from SinPage.txt describe the
''' main office, and SinRow.txt holds five lines per branch office. The public function opens both
''' readers and calls sinPageExport only when SinPage.txt has data. sinPageExport writes the main
''' office and then repeats sinRowExport until SinRow.txt is exhausted. Lines are written as read,
''' so the order of the calls must match the line order in each file.
''' </summary>
Module ModXmlKyokaEigyoIchiranKosin
    '許可_変更_営業所一覧表
    Public Function makeKyokaEigyoIchiranKosinXmlFile() As Boolean
        makeKyokaEigyoIchiranKosinXmlFile = False

        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(szTmpFolder)
        Dim szSinPageFname As String = szTmpFolder & "SinPage.txt"
        Dim szSinRowFname As String = szTmpFolder & "SinRow.txt"

        Dim szOutFname As String = ModMain.szgXmlFname
        ' Unlike srRow, this reader is opened outside the Try, so a missing SinPage.txt throws
        ' before SinRow.txt is opened or the output is created.
        Dim srPage As New System.IO.StreamReader(szSinPageFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRow As System.IO.StreamReader = Nothing

        Dim xws As New System.Xml.XmlWriterSettings()
        xws.Encoding = System.Text.Encoding.UTF8   'エンコーディング方式の指定
        xws.Indent = True
        xws.IndentChars = vbTab
        xws.NewLineOnAttributes = True
        xws.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            srRow = New System.IO.StreamReader(szSinRowFname, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = System.Xml.XmlWriter.Create(szOutFname, xws)
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("営業所一覧表更新")
            'ページ内　行の繰り返し
            '''''''''''''''''''''''''''''''''''
            If srPage.Peek > -1 Then
                Call sinPageExport(xw, srPage, srRow)
            End If

            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            If srRow IsNot Nothing Then srRow.Close()
            srPage.Close()
        End Try
        ' This is reached only when the Try completes. An exception skips it and propagates, so
        ' the caller never receives False from this function.
        Return True

    End Function
    ''' <summary>
    ''' Unlike itemExp, these lines are written whole without splitting, so any commas stay part of
    ''' the value.
    ''' </summary>
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader,
                                   ByRef srRow As System.IO.StreamReader) As Boolean
        Dim szRecLine As String = ""

        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_主たる営業所の名称", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_郵便番号", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_所在地", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_電話番号", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_営業しようとする建設業", szRecLine)

        'ページ内　行の繰り返し
        '''''''''''''''''''''''''''''''''''
        If srRow.Peek > -1 Then
            xw.WriteStartElement("従たる営業所")
            While srRow.Peek > -1
                Call sinRowExport(xw, srRow)
            End While
            xw.WriteEndElement()
        End If
        sinPageExport = True
    End Function
    ''' <summary>
    ''' Consumes five lines per office, so the file's line count must be a multiple of five for each
    ''' group to line up.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean

        xw.WriteStartElement("営業所一覧表更新_従たる営業所繰り返し")
        Dim szVal As String = ""

        szVal = srRow.ReadLine
        xw.WriteElementString("従たる営業所_営業所の名称", szVal)
        szVal = srRow.ReadLine
        xw.WriteElementString("従たる営業所_郵便番号", szVal)
        szVal = srRow.ReadLine
        xw.WriteElementString("従たる営業所_所在地", szVal)
        szVal = srRow.ReadLine
        xw.WriteElementString("従たる営業所_電話番号", szVal)
        szVal = srRow.ReadLine
        xw.WriteElementString("従たる営業所_営業しようとする建設業", szVal)

        xw.WriteEndElement()

        sinRowExport = True
    End Function
    ''' <summary>
    ''' Writes szVal unchanged under szCntName and returns True in every case.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean

        xw.WriteElementString(szCntName, szVal)

        itemExpVal = True
    End Function
    ''' <summary>
    ''' Reads one line and writes field 1 of its comma split under szCntName, so "a,b" gives "b". A
    ''' line without a comma throws IndexOutOfRangeException.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader,
                             ByVal szCntName As String) As Boolean
        Dim szRecLine As String = ""
        Dim vtItems() As String = {}
        Dim szCntVal As String = ""

        szRecLine = srPage.ReadLine
        vtItems = szRecLine.Split(CChar(","))
        szCntVal = vtItems(1)
        xw.WriteElementString(szCntName, szCntVal)

        itemExp = True
    End Function

End Module
