''' <summary>
''' Builds the XML for a corporate income statement from comma-separated Shift_JIS row files found
''' in the temporary folder. makeZaiHouSonXmlFile opens one XmlWriter and passes it by reference to
''' one exporter per section in a fixed order, so the element order in the output follows the call
''' order. Each exporter reads its own SinRowXXX.txt line by line: field 0 is a key, field 2 is the
''' element name and field 3 is the value, and every element is written through itemExpVal. Five
''' sections also read a companion "add" file, whose lines are written as numbered free-entry
''' elements right after one anchor row. Every line needs at least four fields; a shorter line
''' throws IndexOutOfRangeException, which reaches the caller after the Finally blocks close the
''' readers.
''' </summary>
Module ModZaiHouSon

    ''' <summary>
    ''' Writes the corporate income statement. Each section is followed at the same level by the
    ''' running total built from its own file: 営業利益損失, 経常利益損失, 税引前当期純利益損失 and 当期純利益損失.
    ''' </summary>
    Public Function makeZaiHouSonXmlFile() As Boolean

        '対象ファイル名取得
        Dim szPathTarget As String = ""
        Dim szFnamePages As String = ""
        Dim szFnameRow As String = ""

        ' GetTmpFolder's result gets a trailing backslash, so file names can be joined by plain
        ' concatenation; every exporter below repeats this step.
        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFnamePages = String.Concat(szPathTarget, "SinPage.txt")
        szFnameRow = String.Concat(szPathTarget, "SinRow.txt")

        '出力ファイル名　
        Dim szFnameExp As String = ""
        ' The output path is read from the module-level ModMain.szgXmlFname, so the caller must
        ' set it before calling this function; XmlWriter.Create replaces any file already at that
        ' path.
        szFnameExp = ModMain.szgXmlFname

        ' This reader is opened before the Try, so a missing SinRow.txt throws before the XML file
        ' is created. It is only closed in the Finally and is never read.
        Dim sr As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))

        'XMLWrite初期化
        Dim xwSetting As Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()

        'XMLファイル書き込み
        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            xw = System.Xml.XmlWriter.Create(szFnameExp, xwSetting)
            ' The root 申請書 wraps 損益計算書_法人; the two WriteEndElement calls after the last total
            ' close them in reverse order.
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("損益計算書_法人")

            ' Each section element is opened here and closed after its exporter returns, so every
            ' element the exporter writes becomes its child.
            xw.WriteStartElement("売上高")
            Call uriagedakaExport(xw)
            xw.WriteEndElement()

            xw.WriteStartElement("売上原価")
            Call uriageGenkaExport(xw)
            xw.WriteEndElement()

            xw.WriteStartElement("売上総利益損失")
            Call uriageSoriekiExport(xw)
            xw.WriteEndElement()

            xw.WriteStartElement("販売費及び一般管理費")
            Call hanbaikanriExport(xw)
            xw.WriteEndElement()

            ' This module's gokeiExport takes the element name from the caller and ignores CSV
            ' field 2.
            Call gokeiExport(xw, "SinRowEIG.txt", "営業利益損失") '合計

            ' The operating income total above is written straight under 損益計算書_法人 with no wrapping
            ' element, between two sections, and the same holds for every total.
            xw.WriteStartElement("営業外収益")
            Call eigyogaiShuekiExport(xw)
            xw.WriteEndElement()

            xw.WriteStartElement("営業外費用")
            Call eigyogaiHiyoExport(xw)
            xw.WriteEndElement()

            Call gokeiExport(xw, "SinRowKIR.txt", "経常利益損失") '合計

            xw.WriteStartElement("特別利益")
            Call tokubetuRiekiExport(xw)
            xw.WriteEndElement()

            xw.WriteStartElement("特別損失")
            Call tokubetuSonsituExport(xw)
            xw.WriteEndElement()

            Call gokeiExport(xw, "SinRowZER.txt", "税引前当期純利益損失") '合計

            ' Corporate tax rows get no section element of their own: hojinzeiExport writes them
            ' directly under 損益計算書_法人, unlike the sections above.
            Call hojinzeiExport(xw)

            Call gokeiExport(xw, "SinRowTJR.txt", "当期純利益損失") '合計

            xw.WriteEndElement()
            xw.WriteEndElement()
            ' There is no Catch, so if any exporter throws, the Finally still closes the writer
            ' and the reader and the exception passes to the caller.
            xw.Flush()
        Finally
            If xw IsNot Nothing Then xw.Close()
            sr.Close()

        End Try

        ' True is the only value ever returned; failures show up as exceptions instead.
        Return True

    End Function

    ''' <summary>
    ''' The subtotal row is renamed 売上高合計, and every other row uses field 2 as its element name.
    ''' </summary>
    Private Function uriagedakaExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim tariKariCode As String = ""
        Dim buff As String = ""
        Dim arry As String()

        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        'ファイル名　
        Dim szPathTarget As String = ""
        Dim szFname As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFname = String.Concat(szPathTarget, "SinRowURI.txt")

        ' Opened before the Try, so a missing SinRowURI.txt throws before there is anything to
        ' close.
        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            ' Peek returns -1 only at the end of the stream, so every line is read, blank ones
            ' included; a blank line splits into a single field and arry(2) then throws.
            While sr.Peek() > -1
                buff = sr.ReadLine
                ' Split does no quote handling, so a comma inside a field, such as a value written
                ' as 1,000, shifts the later fields.
                arry = buff.Split(","c)

                ' Field 1 is never read; only fields 0, 2 and 3 are used, in that order.
                tariKariCode = arry(0)
                szTitle = arry(2)
                szVal = arry(3)

                ' The key must match field 0 exactly, including the full-width space before 小計. A near
                ' miss would be written under its field-2 title.
                If tariKariCode = "経常損益営業損益売上高売上高　小計" Then
                    szTitle = "売上高合計"
                    itemExpVal(xw, szTitle, szVal)
                Else
                    itemExpVal(xw, szTitle, szVal)
                End If
            End While
        Finally
            sr.Close()
        End Try
        Return True

    End Function

    Private Function uriageGenkaExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim tariKariCode As String = ""
        Dim buff As String = ""
        Dim arry As String()

        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        'ファイル名　
        Dim szPathTarget As String = ""
        Dim szFname As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        ' Reads SinRowGEN.txt with the same layout and loop as the sales export.
        szFname = String.Concat(szPathTarget, "SinRowGEN.txt")

        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            While sr.Peek() > -1
                buff = sr.ReadLine
                arry = buff.Split(","c)

                tariKariCode = arry(0)
                szTitle = arry(2)
                szVal = arry(3)

                ' Same rule as the sales subtotal, renamed 売上原価合計.
                If tariKariCode = "経常損益営業損益売上原価売上原価　小計" Then
                    szTitle = "売上原価合計"
                    itemExpVal(xw, szTitle, szVal)
                Else
                    itemExpVal(xw, szTitle, szVal)
                End If

            End While
        Finally
            sr.Close()
        End Try

        Return True

    End Function

    Private Function uriageSoriekiExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim tariKariCode As String = ""
        Dim buff As String = ""
        Dim arry As String()

        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        'ファイル名　
        Dim szPathTarget As String = ""
        Dim szFname As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        ' Reads SinRowUSR.txt with the same layout and loop as the sales export.
        szFname = String.Concat(szPathTarget, "SinRowUSR.txt")

        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            While sr.Peek() > -1
                buff = sr.ReadLine
                arry = buff.Split(","c)

                tariKariCode = arry(0)
                szTitle = arry(2)
                szVal = arry(3)

                ' Same rule, renamed 売上総利益合計.
                If tariKariCode = "経常損益営業損益売上総利益売上総利益　小計" Then
                    szTitle = "売上総利益合計"
                    itemExpVal(xw, szTitle, szVal)
                Else
                    itemExpVal(xw, szTitle, szVal)
                End If

            End While
        Finally
            sr.Close()
        End Try

        Return True

    End Function
    ''' <summary>
    ''' This is the first section with free-entry rows. Each loop pass hands one line to
    ''' hankbaikanriRowExport, which reads exactly one line of srRow, so the loop ends when srRow is
    ''' exhausted. If the anchor row never appears, no line of the add file is written.
    ''' </summary>
    Private Function hanbaikanriExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)

        Dim szFnameRow As String = String.Concat(szPathTarget, "SinRowHAN.txt")
        Dim szFnameRowAdd As String = String.Concat(szPathTarget, "SinRowHANadd.txt")

        'sr（検索元）作成
        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            ' The add file is opened inside the Try, so if it is missing, the Finally still closes
            ' srRow; srRowAdd is then still Nothing, which is why it is checked first.
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call hankbaikanriRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Consumes one line of srRow on each call. The free-entry rows follow the 保険料 row, and the
    ''' section subtotal gets a fixed name.
    ''' </summary>
    Private Function hankbaikanriRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        'XMLに書き込む行目の科目、値
        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        ' ReadLine advances the shared reader; the caller's Peek check has already confirmed a
        ' line is available, so buff is not Nothing here.
        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTarC As String = ""

        buffTarC = arry(0)

        If buffTarC = "経常損益営業損益販売費等保険料" Then

            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            ' Reads srRowAdd to its end, so a repeated 保険料 line adds no more free-entry rows.
            If addRowExport(xw, srRowAdd) Then

            End If
        ElseIf buffTarC = "経常損益営業損益販売費等販売費等　小計" Then

            ' The subtotal key also contains a full-width space before 小計.
            szTitle = "販売費及び一般管理費合計"
            ' The subtotal ignores field 2 and uses a fixed name, but it still reads field 3, so
            ' the line needs four fields.
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same two-reader pattern as hanbaikanriExport, over SinRowEIS.txt and SinRowEISadd.txt.
    ''' </summary>
    Private Function eigyogaiShuekiExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)

        Dim szFnameRow As String = String.Concat(szPathTarget, "SinRowEIS.txt")
        Dim szFnameRowAdd As String = String.Concat(szPathTarget, "SinRowEISadd.txt")

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            ' As in hanbaikanriExport, opening the add file inside the Try ensures srRow is closed
            ' even when this open fails.
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call eigyougaiShuekiRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads one line of srRow per call; the anchor row writes its own element first and then all
    ''' free-entry rows, so the free-entry rows sit right after it.
    ''' </summary>
    Private Function eigyougaiShuekiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        'XMLに書き込む行目の科目、値
        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTarC As String = ""

        buffTarC = arry(0)

        ' The free-entry rows from SinRowEISadd follow 受取利息及び配当金.
        If buffTarC = "経常損益営業外損益営業外収益受取利息及び配当金" Then
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            ' addRowExport drains srRowAdd, so a second anchor line would add nothing more.
            If addRowExport(xw, srRowAdd) Then

            End If
        ElseIf buffTarC = "経常損益営業外損益営業外収益営業外収益　小計" Then

            ' The fixed name replaces field 2 only when field 0 matches exactly, including the
            ' full-width space before 小計.
            szTitle = "営業外収益合計"
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same two-reader pattern, over SinRowEIH.txt and SinRowEIHadd.txt.
    ''' </summary>
    Private Function eigyogaiHiyoExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)

        Dim szFnameRow As String = String.Concat(szPathTarget, "SinRowEIH.txt")
        Dim szFnameRowAdd As String = String.Concat(szPathTarget, "SinRowEIHadd.txt")

        'sr（検索元）作成
        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call eigyougaiHiyoRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads one line of srRow per call, using the same three-way branch as the other section row
    ''' exporters.
    ''' </summary>
    Private Function eigyougaiHiyoRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        'XMLに書き込む行目の科目、値
        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTarC As String = ""

        buffTarC = arry(0)

        ' The free-entry rows from SinRowEIHadd follow 貸倒損失.
        If buffTarC = "経常損益営業外損益営業外費用貸倒損失" Then
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            If addRowExport(xw, srRowAdd) Then

            End If
        ElseIf buffTarC = "経常損益営業外損益営業外費用営業外費用　小計" Then

            ' The fixed name applies only on an exact match of the full-width-space key; otherwise
            ' field 2 is used.
            szTitle = "営業外費用合計"
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same two-reader pattern, over SinRowTOR.txt and SinRowTORadd.txt.
    ''' </summary>
    Private Function tokubetuRiekiExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)

        Dim szFnameRow As String = String.Concat(szPathTarget, "SinRowTOR.txt")
        Dim szFnameRowAdd As String = String.Concat(szPathTarget, "SinRowTORadd.txt")

        'sr（検索元）作成
        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call tokubetuRiekiRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads one line per call; the free-entry rows are written right after the anchor row's own
    ''' element.
    ''' </summary>
    Private Function tokubetuRiekiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        'XMLに書き込む行目の科目、値
        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTarC As String = ""

        buffTarC = arry(0)

        ' The free-entry rows from SinRowTORadd follow 前期損益修正益.
        If buffTarC = "特別損益特別利益前期損益修正益" Then
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            If addRowExport(xw, srRowAdd) Then

            End If
        ElseIf buffTarC = "特別損益特別利益特別利益　小計" Then

            ' The fixed name applies only on an exact key match; any other line is written under
            ' its field-2 title.
            szTitle = "特別利益合計"
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same two-reader pattern, over SinRowTOS.txt and SinRowTOSadd.txt.
    ''' </summary>
    Private Function tokubetuSonsituExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)

        Dim szFnameRow As String = String.Concat(szPathTarget, "SinRowTOS.txt")
        Dim szFnameRowAdd As String = String.Concat(szPathTarget, "SinRowTOSadd.txt")

        'sr（検索元）作成
        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call tokubetuSonsituRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads one line per call, with the same branch structure as tokubetuRiekiRowExport.
    ''' </summary>
    Private Function tokubetuSonsituRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        'XMLに書き込む行目の科目、値
        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTarC As String = ""

        buffTarC = arry(0)

        ' The free-entry rows from SinRowTOSadd follow 前期損益修正損.
        If buffTarC = "特別損益特別損失前期損益修正損" Then
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            If addRowExport(xw, srRowAdd) Then

            End If
        ElseIf buffTarC = "特別損益特別損失特別損失　小計" Then

            ' The fixed name applies only on an exact key match, including the full-width space.
            szTitle = "特別損失合計"
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Corporate tax has no free-entry file. Only the subtotal row is renamed, to 法人税等合計.
    ''' </summary>
    Private Function hojinzeiExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim tariKariCode As String = ""
        Dim buff As String = ""
        Dim arry As String()

        Dim szTitle As String = "" : szTitle = ""
        Dim szVal As String = "" : szVal = ""

        'ファイル名　
        Dim szPathTarget As String = ""
        Dim szFname As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFname = String.Concat(szPathTarget, "SinRowHOJ.txt")

        ' Opened before the Try; a missing SinRowHOJ.txt throws before the loop starts.
        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            While sr.Peek() > -1
                buff = sr.ReadLine
                arry = buff.Split(","c)

                tariKariCode = arry(0)
                szTitle = arry(2)
                szVal = arry(3)

                ' Here too the key has a full-width space before 小計; every other line is written
                ' under its field-2 title.
                If tariKariCode = "法人税等法人税等　小計" Then
                    szTitle = "法人税等合計"
                    itemExpVal(xw, szTitle, szVal)
                Else
                    itemExpVal(xw, szTitle, szVal)
                End If
            End While
        Finally
            sr.Close()
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Numbering restarts at 1 on each call because iCount is local. For example, three lines give
    ''' 自由入力欄1 to 自由入力欄3, each with a _科目名 and a _金額 element.
    ''' </summary>
    Private Function addRowExport(ByRef xw As Xml.XmlWriter, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim szTitle As String = ""
        Dim szVal As String = ""

        ' The count is concatenated with & into the element names, so the second line gives
        ' 自由入力欄2_科目名 and 自由入力欄2_金額.
        Dim iCount As Long = 1

        Dim wszTitleCnt As String = ""
        Dim wszValCnt As String = ""

        ' Reads until the end of the add file, so after one call the reader is exhausted and any
        ' later call writes nothing.
        While srRowAdd.Peek() > -1
            Dim buff As String = srRowAdd.ReadLine
            Dim arry As String() = buff.Split(","c)

            ' Field 0 of a free-entry line is ignored; only fields 2 and 3 are used, and the line
            ' still needs four fields.
            szTitle = arry(2)
            szVal = arry(3)

            wszTitleCnt = "自由入力欄" & iCount & "_科目名"
            wszValCnt = "自由入力欄" & iCount & "_金額"

            ' Field 2 becomes element text here, not an element name, so a free-entry title need
            ' not be a valid XML name.
            itemExpVal(xw, wszTitleCnt, szTitle)
            itemExpVal(xw, wszValCnt, szVal)
            iCount = iCount + 1

        End While

        Return True

    End Function

    ''' <summary>
    ''' Every line writes an element named szTitle with field 3 as its value. Two lines give two
    ''' elements with the same name, and an empty file writes no total.
    ''' </summary>
    Private Function gokeiExport(ByRef xw As Xml.XmlWriter, ByVal szFnameRow As String, ByVal szTitle As String) As Boolean

        Dim buff As String = ""
        Dim arry As String()

        Dim wstr As String = "" : wstr = ""
        Dim wstrVAL As String = "" : wstrVAL = ""

        'ファイル名　
        Dim szPathTarget As String = "" : szPathTarget = ""
        Dim szFname As String = "" : szFname = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        ' The file name is relative to the temporary folder, so the caller passes only the bare
        ' name.
        szFname = String.Concat(szPathTarget, szFnameRow)

        ' Opened before the Try; a missing totals file throws, and the exception ends the whole
        ' export.
        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            While sr.Peek() > -1
                buff = sr.ReadLine
                arry = buff.Split(","c)

                wstr = szTitle
                ' Only field 3 is read, so fields 0 to 2 can hold anything, but a line still needs
                ' at least four fields.
                wstrVAL = arry(3)
                itemExpVal(xw, wstr, wstrVAL)
            End While
        Finally
            sr.Close()
        End Try

        Return True

    End Function
    ''' <summary>
    ''' The name must be a valid XML name. The subtotal branches above pass fixed names, and other
    ''' rows pass CSV field 2.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean

        ' The writer escapes characters such as & or < in the value, and an empty value still
        ' produces an element; an invalid name throws ArgumentException instead.
        xw.WriteElementString(szCntName, szVal)

        Return True

    End Function

End Module
