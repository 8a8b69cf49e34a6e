''' <summary>
''' Converts two Shift_JIS comma-separated work files from the temp folder into a UTF-8 XML file at
''' szgXmlFname, nested as 申請書 &gt; 工事経歴書 &gt; 建設工事の種類. makeKyokaKojiKeirekiKkXmlFile opens
''' KkPage.txt, KkRow.txt and the writer, then hands all three to KkPageExport. KkPageExport reads
''' the single header line of KkPage.txt and writes the totals. Unless that line marks the trade as
''' having no work record, it then calls KkRowExport once per remaining line of KkRow.txt. isExpUchi
''' decides, from the two-digit trade code taken from the header, whether the extra "うち" amount
''' columns are written in both the header and every row.
''' </summary>
Module ModXmlKyokaKojiKeireki
    Public Function makeKyokaKojiKeirekiKkXmlFile() As Boolean
        Dim szTmp As String
        szTmp = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTmp)
        Dim szfile As String
        szfile = szTmp & "KkPage.txt"
        Dim szRowFile As String
        szRowFile = szTmp & "KkRow.txt"

        Dim fXml As String
        fXml = szgXmlFname
        Dim sr_Page As System.IO.StreamReader
        Dim sr_Row As System.IO.StreamReader

        ' KkPage.txt is opened before any Try, so a failure here leaves nothing else to release.
        sr_Page = New System.IO.StreamReader(szfile, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            ' If KkRow.txt cannot be opened, the page reader is closed before rethrowing, because
            ' the Finally below does not cover this point yet.
            sr_Row = New System.IO.StreamReader(szRowFile, System.Text.Encoding.GetEncoding("shift_jis"))
        Catch
            sr_Page.Close()
            Throw
        End Try

        ' The input is read as Shift_JIS and the output is written as UTF-8 with tab indentation
        ' and LF line ends.
        Dim xmlWS As System.Xml.XmlWriterSettings
        xmlWS = New System.Xml.XmlWriterSettings()
        xmlWS.Encoding = System.Text.Encoding.UTF8
        xmlWS.Indent = True
        xmlWS.IndentChars = vbTab
        xmlWS.NewLineOnAttributes = True
        xmlWS.NewLineChars = vbLf
        Dim xw As System.Xml.XmlWriter
        ' If the XML file cannot be created, both readers are closed here and the exception is
        ' rethrown.
        Try
            xw = System.Xml.XmlWriter.Create(fXml, xmlWS)
        Catch
            sr_Row.Close()
            sr_Page.Close()
            Throw
        End Try

        Try
            xw.WriteStartElement("申請書")

            xw.WriteStartElement("工事経歴書")

            xw.WriteStartElement("建設工事の種類")

            KkPageExport(xw, sr_Page, sr_Row)

            ' The three end calls close 建設工事の種類, 工事経歴書 and 申請書, in that order.
            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.WriteEndElement()

            xw.Flush()

        Finally
            ' The writer and both readers are closed even when an exception escapes, so a failure
            ' surfaces as that exception and the function never returns False.
            xw.Close()
            sr_Row.Close()
            sr_Page.Close()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads exactly one line from srPage and writes one 工事経歴書_建設工事の種類繰り返し element. Fields are
    ''' taken by fixed position, up to index 15 when isExpUchi holds and up to index 14 otherwise. A
    ''' shorter line raises IndexOutOfRangeException, and an empty page file makes ReadLine return
    ''' Nothing, which fails on Split.
    ''' </summary>
    Private Function KkPageExport(ByRef xw As System.Xml.XmlWriter, ByRef srPage As System.IO.StreamReader, ByRef srRow As System.IO.StreamReader) As Boolean

        xw.WriteStartElement("工事経歴書_建設工事の種類繰り返し")

        Dim aryStr() As String

        Dim aTmp As String

        Dim aTmpl As Long

        Dim szKoshu As String

        Dim bTmp As Boolean

        ' Split does no quote handling, so a comma inside a value would shift every later index.
        aryStr = srPage.ReadLine.Split(",")

        ' CLng throws if field 1 or 2 is not numeric, which aborts the export through the caller's
        ' Finally.
        aTmpl = CLng(aryStr(1))
        aTmpl = CLng(aryStr(2))
        aTmp = aryStr(3)

        ' Pads the trade code to two digits, for example "5" becomes "05", so that it can match
        ' the codes in isExpUchi. "10" stays unchanged.
        aTmp = aTmp.PadLeft(2, "0")
        szKoshu = aTmp

        xw.WriteElementString("建設工事の種類", aTmp)

        aTmp = aryStr(4)

        bTmp = False

        ' The comparison is binary and exact, so only the string "1" counts; " 1" or "01" leave
        ' bTmp False.
        If StrComp(aTmp, "1", vbBinaryCompare) = 0 Then

            bTmp = True

        End If

        aTmp = aryStr(5)

        xw.WriteElementString("税込又は税抜の別", aTmp)

        ' The page line holds the 合計 block in fields 6 to 10 and the 小計 block in fields 11 to 15.
        Dim szKei_Ken As String
        szKei_Ken = aryStr(6)

        Dim szSho_Ken As String
        szSho_Ken = aryStr(11)

        xw.WriteElementString("合計_件数", szKei_Ken)

        aTmp = aryStr(7)

        xw.WriteElementString("合計_請負代金の額", aTmp)

        ' For trade codes 01, 05 and 10 the extra amounts in fields 8, 10, 13 and 15 are written.
        ' For any other code those fields are skipped, but the positions of the other fields do
        ' not move.
        If isExpUchi(szKoshu) Then

            aTmp = aryStr(8)

            xw.WriteElementString("合計_うちPC法面処理鋼橋上部", aTmp)

        End If

        Dim szKei_Ukeoi As String

        szKei_Ukeoi = aryStr(9)

        xw.WriteElementString("合計_うち元請工事_請負代金の額", szKei_Ukeoi)

        If isExpUchi(szKoshu) Then

            aTmp = aryStr(10)

            xw.WriteElementString("合計_うち元請工事_うちPC法面処理鋼橋上部", aTmp)

        End If

        xw.WriteElementString("小計_件数", szSho_Ken)

        Dim szSho_Ukeoi As String
        szSho_Ukeoi = aryStr(12)

        xw.WriteElementString("小計_請負代金の額", szSho_Ukeoi)

        If isExpUchi(szKoshu) Then

            aTmp = aryStr(13)

            xw.WriteElementString("小計_うちPC法面処理鋼橋上部", aTmp)

        End If

        Dim szSho_Moto_Ukeoi As String
        szSho_Moto_Ukeoi = aryStr(14)

        xw.WriteElementString("小計_うち元請工事_請負代金の額", szSho_Moto_Ukeoi)

        If isExpUchi(szKoshu) Then

            aTmp = aryStr(15)

            xw.WriteElementString("小計_うち元請工事_うちPC法面処理鋼橋上部", aTmp)

        End If

        ' Field 4 is written as is, and its value "1" also controls the branch below.
        xw.WriteElementString("工事実績なし", aryStr(4))

        ' When field 4 is "1", no 工事経歴 element is written and KkRow.txt is left unread.
        If bTmp = False Then

            xw.WriteStartElement("工事経歴")

            ' Each KkRowExport call consumes exactly one line, so the loop writes one 工事経歴繰り返し per
            ' remaining line. An empty row file still yields an empty 工事経歴 element.
            Do Until srRow.Peek() < 0

                '工事経歴
                KkRowExport(xw, srRow, szKoshu)

            Loop

            xw.WriteEndElement()

        End If

        xw.WriteEndElement()

        Return True

    End Function

    ''' <summary>
    ''' Matches whole two-character strings only, which is why the caller pads the code first.
    ''' </summary>
    Private Function isExpUchi(ByVal szKoshu As String) As Boolean
        Select Case szKoshu
            Case "01"
                Return True
            Case "05"
                Return True
            Case "10"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Consumes one line of srRow and writes one 工事経歴繰り返し from fields 2 to 16. Fields 0 and 1 are
    ''' not read, and index 16 is always read, so a line needs at least 17 fields.
    ''' </summary>
    Private Function KkRowExport(ByRef xw As System.Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByVal szKoshu As String) As Boolean
        xw.WriteStartElement("工事経歴繰り返し")

        Dim aryStr() As String

        aryStr = srRow.ReadLine.Split(",")

        Dim aTmp As String

        Dim aCount As Integer

        aTmp = aryStr(2)
        ' The length limits below only warn: a modal MsgBox blocks the export until the user
        ' dismisses it, and the value is then written unchanged.
        aCount = 255
        If aTmp.Length > aCount Then
            MsgBox("注文者「" & aTmp & "」が255文字を超えています。", MsgBoxStyle.Information, "工事経歴書　XMLファイル出力")
        End If

        xw.WriteElementString("注文者", aTmp)

        aTmp = aryStr(3)

        xw.WriteElementString("元請又は下請の別", aTmp)

        aTmp = aryStr(4)

        xw.WriteElementString("JVの別", aTmp)

        aTmp = aryStr(5)
        aCount = 255
        If aTmp.Length > aCount Then
            MsgBox("工事名「" & aTmp & "」が255文字を超えています。", MsgBoxStyle.Information, "工事経歴書　XMLファイル出力")
        End If
        xw.WriteElementString("工事名", aTmp)

        aTmp = aryStr(6)

        ' The site location is the only row field omitted when it is empty; every other field is
        ' written even if blank.
        If aTmp.Length > 0 Then
            xw.WriteElementString("工事現場のある都道府県及び市区町村名", aTmp)
        End If

        aTmp = aryStr(7)

        xw.WriteElementString("配置技術者_氏名1", aTmp)

        aTmp = aryStr(8)

        xw.WriteElementString("配置技術者_氏名2", aTmp)

        aTmp = aryStr(9)

        xw.WriteElementString("配置技術者_主任技術者又は監理技術者の別", aTmp)

        aTmp = aryStr(10)
        ' The limit counts characters, not digits. "123456789012" (12 characters) triggers the
        ' message, and so would a shorter value that contains signs or separators and exceeds 11
        ' characters.
        aCount = 11
        If aTmp.Length > aCount Then
            MsgBox("完成工事高" & aTmp & "が" & aCount & "桁を超えています。", MsgBoxStyle.Information, "工事経歴書　XMLファイル出力")
        End If
        xw.WriteElementString("請負代金_工事進行基準適用の完成工事高", aTmp)

        aTmp = aryStr(11)
        aCount = 11
        If aTmp.Length > aCount Then
            MsgBox("請負代金" & aTmp & "が" & aCount & "桁を超えています。", MsgBoxStyle.Information, "工事経歴書　XMLファイル出力")
        End If

        xw.WriteElementString("請負代金", aTmp)

        ' Fields 12 and 13 are read only for trade codes 01, 05 and 10. Fields 14 to 16 keep the
        ' same positions either way.
        If isExpUchi(szKoshu) Then

            aTmp = aryStr(12)
            aCount = 11
            If aTmp.Length > aCount Then
                MsgBox("完成工事高" & aTmp & "が" & aCount & "桁を超えています。", MsgBoxStyle.Information, "工事経歴書　XMLファイル出力")
            End If

            xw.WriteElementString("請負代金_うちPC法面処理鋼橋上部_工事進行基準適用の完成工事高", aTmp)

            aTmp = aryStr(13)
            aCount = 11
            If aTmp.Length > aCount Then
                MsgBox("請負代金うち" & aTmp & "が" & aCount & "桁を超えています。", MsgBoxStyle.Information, "工事経歴書　XMLファイル出力")
            End If

            xw.WriteElementString("請負代金_うちPC法面処理鋼橋上部", aTmp)

        End If

        aTmp = aryStr(14)

        xw.WriteElementString("工期_着工年月", aTmp)

        aTmp = aryStr(15)

        xw.WriteElementString("工期_完成又は完成予定年月", aTmp)

        aTmp = aryStr(16)

        xw.WriteElementString("未成工事の場合はチェック", aTmp)

        xw.WriteEndElement()

        Return True

    End Function

End Module
