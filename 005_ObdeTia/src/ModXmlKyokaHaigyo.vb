''' <summary>
''' Writes the XML for the notice of business closure from SinPage.txt. When the file has data,
''' sinPageExport writes one element per line under 申請書 and 廃業届. itemExp supplies each element's
''' text from the second comma field of the line it consumes.
''' </summary>
Module ModXmlKyokaHaigyo
    '許可_廃業届
    Public Function makeKyokaHaigyotodokeXmlFile() As Boolean
        makeKyokaHaigyotodokeXmlFile = False

        Dim szTmpFolder As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(szTmpFolder)
        Dim szSinPageFname As String = szTmpFolder & "SinPage.txt"

        Dim szOutFname As String = ModMain.szgXmlFname
        ' The reader is opened before the Try, so a missing file throws before the output file is
        ' created or replaced.
        Dim srPage As New System.IO.StreamReader(szSinPageFname, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xws As New System.Xml.XmlWriterSettings()
        xws.Encoding = System.Text.Encoding.UTF8   'エンコーディング方式の指定
        xws.Indent = True
        xws.IndentChars = vbTab
        xws.NewLineOnAttributes = True
        xws.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            xw = System.Xml.XmlWriter.Create(szOutFname, xws)

            xw.WriteStartElement("申請書")

            xw.WriteStartElement("廃業届")
            'ページ内　行の繰り返し
            ''''''''''''''''''''''''''''''''''''''''
            If srPage.Peek > -1 Then
                Call sinPageExport(xw, srPage)
            End If

            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            srPage.Close()
        End Try
        ' This is reached only when no exception occurs. Exceptions propagate because the Try has
        ' no Catch.
        Return True

    End Function
    ''' <summary>
    ''' Consumes one line per call, so "x,3,y" writes "3". A line with no comma throws
    ''' IndexOutOfRangeException, and an exhausted reader makes Split throw NullReferenceException.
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
    ''' <summary>
    ''' Reads exactly 20 lines in this order, taking field 1 of each line. Each of the five 廃業の理由
    ''' lines becomes its own element and carries whatever value its line holds.
    ''' </summary>
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter,
                                   ByRef srPage As System.IO.StreamReader) As Boolean

        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "届出先")
        itemExp(xw, srPage, "届出者1")
        itemExp(xw, srPage, "届出者2")
        itemExp(xw, srPage, "届出者3")
        itemExp(xw, srPage, "代理人1")
        itemExp(xw, srPage, "代理人2")

        itemExp(xw, srPage, "届出の区分")
        itemExp(xw, srPage, "大臣知事コード")
        itemExp(xw, srPage, "般特区分")
        itemExp(xw, srPage, "許可年度")
        itemExp(xw, srPage, "許可番号")
        itemExp(xw, srPage, "許可年月日")

        itemExp(xw, srPage, "廃業した建設業")
        itemExp(xw, srPage, "届出時に許可を受けている建設業")
        itemExp(xw, srPage, "廃業等の年月日")
        itemExp(xw, srPage, "廃業の理由_1許可に係る建設業者が死亡したため")
        itemExp(xw, srPage, "廃業の理由_2法人が合併により消滅したため")
        itemExp(xw, srPage, "廃業の理由_3法人が破産手続き開始の決定により解散したため")
        itemExp(xw, srPage, "廃業の理由_4法人が合併または破産手続き開始の決定以外の事由により解散したため")
        itemExp(xw, srPage, "廃業の理由_5許可を受けた建設業を廃止したため")

        sinPageExport = True
    End Function

End Module
