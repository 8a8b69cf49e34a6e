' Builds the 申請書/その他の審査項目社会性等 XML from SinPage.txt, where each line supplies one element in a
' fixed order. makeFenvovexEtcXmlFile opens the Shift_JIS reader and the UTF-8 XML writer.
' sinPageExport then calls itemExp once per element name, and each call consumes the next line and
' takes its second comma-separated field as the element's text. Output element order is therefore
' the order of the calls, and the line order of SinPage.txt must match it exactly.
Option Strict Off
Option Explicit On

Module ModXmlFenvovexEtc
    Public Function makeFenvovexEtcXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        Dim szTmp As String
        AppendBackslash(szTmpFolder)

        Dim szSinPage As String = szTmpFolder & "SinPage.txt"
        Dim szXmlFile As String = szgXmlFname
        ' Opened before the Try, so a missing SinPage.txt fails before the XML file is created.
        Dim srSinPage As New System.IO.StreamReader(szSinPage, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xwXmlSet As New System.Xml.XmlWriterSettings()
        xwXmlSet.Encoding = System.Text.Encoding.UTF8
        xwXmlSet.Indent = True
        xwXmlSet.IndentChars = ControlChars.Tab
        xwXmlSet.NewLineOnAttributes = True
        xwXmlSet.NewLineChars = Chr(10)
        Dim xwXmlFile As System.Xml.XmlWriter = Nothing
        Try
            xwXmlFile = System.Xml.XmlWriter.Create(szXmlFile, xwXmlSet)
            xwXmlFile.WriteStartElement("申請書")

            xwXmlFile.WriteStartElement("その他の審査項目社会性等")

            sinPageExport(xwXmlFile, srSinPage)

            xwXmlFile.WriteEndElement() 'その他の審査項目社会性等 End

            xwXmlFile.WriteEndElement() '申請書 End

            xwXmlFile.Flush()
        Finally
            If xwXmlFile IsNot Nothing Then xwXmlFile.Close()
            srSinPage.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Only field 1 is kept: "x,5" writes 5, and "x,5,6" also writes 5 because later fields are
    ''' dropped. A line with no comma throws on the index. Reading past end of file returns Nothing,
    ''' so Split throws as well.
    ''' </summary>
    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByVal szCntName As String) As Boolean
        xw.WriteElementString(szCntName, srPage.ReadLine.Split(","c)(1))
        Return True
    End Function

    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, _
                                   ByRef srPage As System.IO.StreamReader) As Boolean

        ' Each call below reads exactly one line, so inserting, removing or reordering a call
        ' shifts every later value onto the wrong element. Lines left over after the last call are
        ' ignored.
        itemExp(xw, srPage, "雇用保険加入の有無")
        itemExp(xw, srPage, "健康保険加入の有無")
        itemExp(xw, srPage, "厚生年金保険加入の有無")
        itemExp(xw, srPage, "建設業退職金共済制度加入の有無")
        itemExp(xw, srPage, "退職一時金制度若しくは企業年金制度導入の有無")
        itemExp(xw, srPage, "法定外労働災害補償制度加入の有無")
        itemExp(xw, srPage, "若年技術職員の継続的な育成及び確保")
        itemExp(xw, srPage, "技術職員数")
        itemExp(xw, srPage, "若年技術職員数")
        itemExp(xw, srPage, "若年技術職員の割合")
        itemExp(xw, srPage, "新規若年技術職員の育成及び確保")
        itemExp(xw, srPage, "新規若年技術職員数")
        itemExp(xw, srPage, "新規若年技術職員の割合")
        itemExp(xw, srPage, "CPD単位取得数")
        itemExp(xw, srPage, "技術者数")
        itemExp(xw, srPage, "技能レベル向上者数")
        itemExp(xw, srPage, "技能者数")
        itemExp(xw, srPage, "控除対象者数")

        itemExp(xw, srPage, "女性の職業生活における活躍の推進に関する法律に基づく認定の状況")
        itemExp(xw, srPage, "次世代育成支援対策推進法に基づく認定の状況")
        itemExp(xw, srPage, "青少年の雇用の促進等に関する法律に基づく認定の状況")
        itemExp(xw, srPage, "建設工事に従事する者の就業履歴を蓄積するために必要な措置の実施状況")

        itemExp(xw, srPage, "営業年数")
        itemExp(xw, srPage, "初めて許可登録を受けた年月日")

        '（休業等期間）年月
        itemExp(xw, srPage, "休業等期間_年")
        itemExp(xw, srPage, "休業等期間_月")

        itemExp(xw, srPage, "備考")

        itemExp(xw, srPage, "民事再生法又は会社更生法の適用の有無")
        itemExp(xw, srPage, "再生手続又は更生手続開始決定日")
        itemExp(xw, srPage, "再生計画又は更生計画認可日")
        itemExp(xw, srPage, "再生手続又は更生手続終結決定日")
        itemExp(xw, srPage, "防災協定の締結の有無")
        itemExp(xw, srPage, "営業停止処分の有無")
        itemExp(xw, srPage, "指示処分の有無")
        itemExp(xw, srPage, "監査の受審状況")
        itemExp(xw, srPage, "公認会計士等の数")
        itemExp(xw, srPage, "二級登録経理試験合格者の数")
        itemExp(xw, srPage, "研究開発費2期平均")
        itemExp(xw, srPage, "審査対象事業年度")
        itemExp(xw, srPage, "前審査対象事業年度")
        itemExp(xw, srPage, "建設機械の所有及びリース台数")
        itemExp(xw, srPage, "エコアクション21の認証の有無")
        itemExp(xw, srPage, "ISO9001の登録の有無")
        itemExp(xw, srPage, "ISO14001の登録の有無")

        Return True

    End Function
End Module
