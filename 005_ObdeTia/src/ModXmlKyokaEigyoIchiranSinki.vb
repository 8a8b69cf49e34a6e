''' <summary>
''' Writes the XML for the sales office list used with new permits. Four whole lines from
''' SinPage.txt describe the main office, and each line of SinRow.txt is one branch office with
''' comma-separated fields. The public function opens both readers and calls sinPageExport only when
''' SinPage.txt has data. sinPageExport writes the main office and runs sinRowExport once per line
''' of SinRow.txt. sinRowExport splits the line, warns on over-long names, and passes the remaining
''' fields to itemExpVal in a fixed index order.
''' </summary>
Module ModXmlKyokaEigyoIchiranSinki
    '許可_新規許可等_営業所一覧表
    Public Function makeKyokaEigyoIchiranSinkiXmlFile() As Boolean
        makeKyokaEigyoIchiranSinkiXmlFile = False

        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(szTmpFolder)
        Dim szSinPageFname As String = szTmpFolder & "SinPage.txt"
        Dim szSinRowFname As String = szTmpFolder & "SinRow.txt"

        Dim szOutFname As String = ModMain.szgXmlFname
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

            xw.WriteStartElement("営業所一覧表新規許可等")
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
        ' This is reached only if the Try finishes. Any exception propagates instead, so False is
        ' never returned.
        Return True

    End Function
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader,
                                   ByRef srRow As System.IO.StreamReader) As Boolean
        Dim szRecLine As String = ""

        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_主たる営業所の名称", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_フリガナ", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_営業しようとする建設業", szRecLine)
        szRecLine = srPage.ReadLine
        xw.WriteElementString("主たる営業所_変更前", szRecLine)

        'ページ内　行の繰り返し
        '''''''''''''''''''''''''''''''''''
        xw.WriteStartElement("従たる営業所")
        ' Each branch is one line here. Peek guarantees a line exists, so the ReadLine in
        ' sinRowExport does not return Nothing.
        While srRow.Peek > -1
            Call sinRowExport(xw, srRow)
        End While
        xw.WriteEndElement()


        sinPageExport = True
    End Function
    ''' <summary>
    ''' Uses fields 2 to 11 of the line; fields 0 and 1 are not output. A line with fewer than 12
    ''' fields throws IndexOutOfRangeException. A comma inside a value shifts every later field by
    ''' one.
    ''' </summary>
    Private Function sinRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean

        Dim szVal As String = ""

        xw.WriteStartElement("営業所一覧表新規許可等_従たる営業所繰り返し")
        ' For a line with fields 0 to 11, index 2 is the name, 3 the reading and 4 the
        ' municipality code, up to 11 for the before-change value. Fields past 11 are ignored.
        Dim vtItems() As String = srRow.ReadLine.Split(CChar(","))

        szVal = vtItems(2)
        ' The length checks only warn, and the value is written whatever its length. Every
        ' over-length value shows its own modal box, which pauses the export. Length counts UTF-16
        ' characters, so each full-width character counts as one.
        If szVal.Length > 40 Then
            MsgBox("従たる営業所_従たる営業所の名称「" & szVal & "」が40文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("従たる営業所_従たる営業所の名称", szVal)

        szVal = vtItems(3)
        ' This check also only warns, with a limit of 255. A 256-character reading shows a box and
        ' is still written in full.
        If szVal.Length > 255 Then
            MsgBox("従たる営業所_フリガナ「" & szVal & "」が255文字を超えています。", MsgBoxStyle.Information, "XMLファイル出力")
        End If
        xw.WriteElementString("従たる営業所_フリガナ", szVal)

        Call itemExpVal(xw, "従たる営業所_従たる営業所の所在地市区町村コード", vtItems(4))
        Call itemExpVal(xw, "従たる営業所_都道府県名", vtItems(5))
        Call itemExpVal(xw, "従たる営業所_市区町村名", vtItems(6))
        Call itemExpVal(xw, "従たる営業所_従たる営業所の所在地", vtItems(7))
        Call itemExpVal(xw, "従たる営業所_郵便番号", vtItems(8))
        Call itemExpVal(xw, "従たる営業所_電話番号", vtItems(9))
        Call itemExpVal(xw, "従たる営業所_営業しようとする建設業", vtItems(10))
        Call itemExpVal(xw, "従たる営業所_変更前", vtItems(11))
        xw.WriteEndElement()

        sinRowExport = True
    End Function
    ''' <summary>
    ''' Writes szVal unchanged as the element text and returns True in every case.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As System.Xml.XmlWriter, szCntName As String, szVal As String) As Boolean

        xw.WriteElementString(szCntName, szVal)

        itemExpVal = True
    End Function
    ''' <summary>
    ''' Reads one line and writes field 1 of its comma split. A line with no comma throws
    ''' IndexOutOfRangeException.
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
