' Writes the permit application form itself as XML to szgXmlFname, taking its 37 values from the
' Shift-JIS file SinPage.txt in the temporary folder. The writer settings are built here rather
' than taken from a shared helper: UTF-8, tab indentation, LF line ends and each attribute on its
' own line. sinPageExport maps the file's lines to element names purely by position, through
' itemExp.
Option Strict On
Option Explicit On
Module ModXmlKyokaSinseisho
    Public Function makeKyokaSinseishoXmlFile() As Boolean
        Dim szPageFpath As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPageFpath)
        szPageFpath = szPageFpath & "SinPage.txt"

        Dim szOutFpath = szgXmlFname

        ' Opened before the Try, so a failure while creating the writer still closes this reader
        ' in Finally. If this open itself fails, nothing else has been opened yet.
        Dim srPage2 As System.IO.StreamReader = New System.IO.StreamReader(szPageFpath, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xwSetting As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings

        xwSetting.Encoding = System.Text.Encoding.UTF8
        xwSetting.Indent = True
        xwSetting.IndentChars = vbTab
        xwSetting.NewLineOnAttributes = True
        xwSetting.NewLineChars = vbLf

        Dim xw As System.Xml.XmlWriter = Nothing
        Try
            xw = System.Xml.XmlWriter.Create(szOutFpath, xwSetting)
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("建設業許可申請書")

            ' An empty SinPage.txt leaves 建設業許可申請書 as an empty element instead of failing on the
            ' first read.
            If srPage2.Peek() > -1 Then
                sinPageExport(xw, srPage2)
            End If

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()

        Finally
            If xw IsNot Nothing Then xw.Close()
            srPage2.Close()
        End Try
        ' Reached only when no exception escaped, so True means the whole file was written.
        Return True

    End Function

    Private Function itemExp(ByRef xw As System.Xml.XmlWriter, _
                          ByRef srPage As System.IO.StreamReader, _
                          ByVal szCntName As String) As Boolean
        Dim szReturn As String = ""
        ' Keeps the second comma-separated field, e.g. "key,value,extra" gives "value". The text
        ' before the comma is ignored, so element names come from the caller, not from the file.
        szReturn = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, szReturn)
        Return True
    End Function

    ''' <summary>
    ''' Reads exactly 37 lines in this order. The file needs at least that many, each value on the
    ''' line matching its position here, and any lines after the 37th are left unread.
    ''' </summary>
    Private Function sinPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader) As Boolean
        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "申請先")
        itemExp(xw, srPage, "申請者1")
        itemExp(xw, srPage, "申請者2")
        itemExp(xw, srPage, "申請者3")
        itemExp(xw, srPage, "代理人1")
        itemExp(xw, srPage, "代理人2")
        Call itemExp(xw, srPage, "許可の有効期間の調整")
        itemExp(xw, srPage, "許可を受けようとする建設業")
        itemExp(xw, srPage, "申請時において既に許可を受けている建設業")
        itemExp(xw, srPage, "商号又は名称のフリガナ")
        itemExp(xw, srPage, "商号又は名称")
        itemExp(xw, srPage, "代表者又は個人の氏名のフリガナ")
        itemExp(xw, srPage, "代表者又は個人の氏名")
        itemExp(xw, srPage, "支配人の氏名")
        itemExp(xw, srPage, "主たる営業所の所在地市区町村コード")
        itemExp(xw, srPage, "都道府県名")
        itemExp(xw, srPage, "市区町村名")
        itemExp(xw, srPage, "主たる営業所の所在地")
        itemExp(xw, srPage, "郵便番号")
        itemExp(xw, srPage, "電話番号")
        itemExp(xw, srPage, "ファックス番号")
        itemExp(xw, srPage, "法人又は個人の別")
        itemExp(xw, srPage, "資本金額又は出資総額")
        itemExp(xw, srPage, "法人番号")
        itemExp(xw, srPage, "兼業の有無")
        itemExp(xw, srPage, "建設業以外に行つている営業の種類")
        itemExp(xw, srPage, "許可換えの区分")
        itemExp(xw, srPage, "旧大臣知事コード")
        itemExp(xw, srPage, "旧般特区分")
        itemExp(xw, srPage, "旧許可年度")
        itemExp(xw, srPage, "旧許可番号")
        itemExp(xw, srPage, "旧許可年月日")
        itemExp(xw, srPage, "連絡先所属等")
        itemExp(xw, srPage, "連絡先氏名")
        itemExp(xw, srPage, "連絡先電話番号")
        itemExp(xw, srPage, "連絡先ファックス番号")
        Return True
    End Function

End Module
