''' <summary>
''' Builds an XML file at the path held in szgXmlFname from comma-separated Shift_JIS row files in
''' the temp folder, under a 申請書 root holding one 損益計算書_個人 element. makeZaiKojSonXmlFile opens the
''' writer and calls the section exporters in a fixed order, and that order is the element order of
''' the output. Each exporter reads its row file to the end and writes one element per line, named
''' from the third field and holding the fourth field as text. Subtotal rows get fixed total names
''' instead, and gokeiExport writes every line of a file under one given name. Three sections also
''' drain a companion "add" file right after one specific row, writing numbered free-entry
''' name/amount pairs.
''' </summary>
Module ModXmlZaiKojSon
    Public Function makeZaiKojSonXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnamePage As String = szTmpFolder + "SinPage.txt"
        Dim szFnameRow As String = szTmpFolder + "SinRow.txt"
        Dim xmlFname As String = szgXmlFname

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xws As Xml.XmlWriterSettings = getXwSetting()
        Dim xw As Xml.XmlWriter
        ' If creating the writer fails, the reader opened above is closed here before rethrowing,
        ' because the Finally below is never reached on that path.
        Try
            xw = Xml.XmlWriter.Create(xmlFname, xws)
        Catch
            srRow.Close()
            Throw
        End Try

        ' The Finally closes both the writer and the reader even if an exporter throws. That
        ' happens on a missing row file, or on a line with fewer than four comma fields. A partly
        ' written XML file can then be left behind.
        Try
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("損益計算書_個人")
            xw.WriteStartElement("売上高")
            uriagedakaExport(xw)
            xw.WriteEndElement() '売上高

            xw.WriteStartElement("完成工事原価")
            kanseikojiGenkaExport(xw)
            ' These two totals are written before the end element below, so they sit inside 完成工事原価
            ' rather than beside it.
            gokeiExport(xw, "SinRowKENGEN.txt", "兼業事業売上原価")
            gokeiExport(xw, "SinRowURIGEN.txt", "売上原価合計")
            xw.WriteEndElement() '完成工事原価

            xw.WriteStartElement("売上総利益損失")
            uriageSoriekiExport(xw)
            xw.WriteEndElement() '売上総利益損失

            xw.WriteStartElement("販売費及び一般管理費")
            hanbaikanriExport(xw)
            xw.WriteEndElement() '販売費及び一般管理費

            ' The operating-profit total has no wrapping section element and sits directly under
            ' 損益計算書_個人.
            gokeiExport(xw, "SinRowEIG.txt", "営業利益損失")

            xw.WriteStartElement("営業外収益")
            eigyogaiShuekiExport(xw)
            xw.WriteEndElement() '営業外収益

            xw.WriteStartElement("営業外費用")
            eigyogaiHiyoExport(xw)
            xw.WriteEndElement() '営業外費用

            gokeiExport(xw, "SinRowJIR.txt", "事業主利益損失")

            ' The note rows are also written directly under 損益計算書_個人, after the owner-profit
            ' total.
            chukiExport(xw)

            ' Closes 損益計算書_個人; the next end element closes 申請書.
            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.Flush()
        Finally
            xw.Close()
            srRow.Close()
        End Try
        ' Success is reported only as True; every failure surfaces as an exception instead of a
        ' False result.
        Return True
    End Function
    Private Function chukiExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowCHUKI.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            ' Peek returns -1 at end of file, so the loop reads every line. Each line must split
            ' into at least four fields. An empty line gives a one-element array, and vals(2) then
            ' throws IndexOutOfRangeException. Quoted fields containing commas are split like any
            ' other text.
            Do While srRow.Peek() > -1
                Dim vals() As String = srRow.ReadLine().Split(","c)
                Dim szCol0 As String = vals(0)
                ' The third field becomes the element name, so it must be a valid XML name or
                ' WriteElementString throws.
                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
            Loop
        Finally
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function uriagedakaExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szCol0 As String = ""
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowURI.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            Do While srRow.Peek() > -1
                Dim vals() As String = srRow.ReadLine().Split(","c)
                szCol0 = vals(0)
                szCol1 = vals(2)
                szCol4 = vals(3)
                If szCol0 = "営業損益売上高売上高　小計" Then
                    szCol1 = "売上高合計"
                    itemExpVal(xw, szCol1, szCol4)
                Else
                    itemExpVal(xw, szCol1, szCol4)
                End If
            Loop
        Finally
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function kanseikojiGenkaExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szCol0 As String = ""
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowKANGEN.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            Do While srRow.Peek() > -1
                Dim vals() As String = srRow.ReadLine().Split(","c)
                szCol0 = vals(0)
                szCol1 = vals(2)
                szCol4 = vals(3)
                ' This follows the same subtotal rule as the sales section: an exact first-field
                ' match swaps in the fixed name 完成工事原価合計.
                If szCol0 = "営業損益完成工事原価完成工事原価　小計" Then
                    szCol1 = "完成工事原価合計"
                    itemExpVal(xw, szCol1, szCol4)
                Else
                    itemExpVal(xw, szCol1, szCol4)
                End If
            Loop
        Finally
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function uriageSoriekiExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowUSR.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            Do While srRow.Peek() > -1
                Dim vals() As String = srRow.ReadLine().Split(","c)
                Dim szCol0 As String = vals(0)
                szCol1 = vals(2)
                szCol4 = vals(3)
                ' Every line here is written as-is, with no subtotal renaming.
                itemExpVal(xw, szCol1, szCol4)
            Loop
        Finally
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function hanbaikanriExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowHAN.txt"
        Dim szFnameRowAdd As String = szTmpFolder + "SinRowHANadd.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            ' The add reader is opened inside the Try, so the main reader is still closed if
            ' opening the add file fails.
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            ' Each call consumes exactly one line from srRow. Both readers are shared across
            ' calls, so their positions carry over from one row to the next.
            Do While srRow.Peek() > -1
                hankbaikanriRowExport(xw, srRow, srRowAdd)
            Loop
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function hankbaikanriRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        ' A line read at end of file would be Nothing. The caller's Peek check prevents that here.
        Dim vals() As String = srRow.ReadLine().Split(","c)
        Dim szCol0 As String = vals(0)
        Select Case szCol0
            Case "営業損益販売費等保険料"
                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
                ' After the insurance row is written, the whole add file is drained, so the
                ' free-entry pairs land immediately after that element. If the row appears again,
                ' the add reader is already at its end and nothing more is written. If it never
                ' appears, the add file's contents are not written at all.
                If addRowExport(xw, srRowAdd) = True Then

                End If
            ' The subtotal keeps only its fourth field and uses a fixed total name. The line must
            ' still have four fields, because vals(3) is read.
            Case "営業損益販売費等販売費等　小計"
                '販売費及び一般管理費合計
                szCol1 = "販売費及び一般管理費合計"
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
            Case Else

                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
        End Select

        Return True

    End Function
    Private Function eigyogaiShuekiExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowEIS.txt"
        Dim szFnameRowAdd As String = szTmpFolder + "SinRowEISadd.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            Do While srRow.Peek() > -1
                eigyougaiShuekiRowExport(xw, srRow, srRowAdd)
            Loop
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function eigyougaiShuekiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim vals() As String = srRow.ReadLine().Split(","c)
        Dim szCol0 As String = vals(0)
        Select Case szCol0
            Case "営業外損益営業外収益受取利息及び配当金"
                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
                ' As in the administrative-cost section, the add file is drained once, directly
                ' after the interest-and-dividends row.
                If addRowExport(xw, srRowAdd) = True Then

                End If
            Case "営業外損益営業外収益営業外収益　小計"
                '営業外収益合計
                szCol1 = "営業外収益合計"
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
            Case Else

                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
        End Select

        Return True
    End Function

    Private Function eigyogaiHiyoExport(ByRef xw As Xml.XmlWriter) As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRow As String = szTmpFolder + "SinRowEIH.txt"
        Dim szFnameRowAdd As String = szTmpFolder + "SinRowEIHadd.txt"

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing
        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            Do While srRow.Peek() > -1
                eigyougaiHiyoRowExport(xw, srRow, srRowAdd)
            Loop
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True
    End Function
    Private Function eigyougaiHiyoRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim vals() As String = srRow.ReadLine().Split(","c)
        Dim szCol0 As String = vals(0)
        Select Case szCol0
            Case "営業外損益営業外費用貸倒損失"
                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
                ' As in the other sections, the add file is drained once, directly after the
                ' bad-debt-loss row.
                If addRowExport(xw, srRowAdd) = True Then

                End If
            Case "営業外損益営業外費用営業外費用　小計"
                '営業外費用合計
                szCol1 = "営業外費用合計"
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
            Case Else

                szCol1 = vals(2)
                szCol4 = vals(3)
                itemExpVal(xw, szCol1, szCol4)
        End Select

        Return True
    End Function
    ''' <summary>
    ''' Numbering restarts at 1 on each call. Each add line becomes two elements: its third field is
    ''' the text of the name element and its fourth field the text of the amount element. For
    ''' example, lines "x,y,雑費,500" and "x,y,交際費,300" give 自由入力欄1_科目名=雑費, 自由入力欄1_金額=500,
    ''' 自由入力欄2_科目名=交際費 and 自由入力欄2_金額=300.
    ''' </summary>
    Private Function addRowExport(ByRef xw As Xml.XmlWriter, ByRef srRowAdd As System.IO.StreamReader) As Boolean
        Dim szCol1 As String = ""
        Dim szCol4 As String = ""
        Dim nAdd As Long = 1
        Dim szName As String = ""
        Dim szVal As String = ""

        Do While srRowAdd.Peek() > -1
            Dim vals() As String = srRowAdd.ReadLine().Split(","c)

            szCol1 = vals(2)
            szCol4 = vals(3)

            szName = "自由入力欄" + CStr(nAdd) + "_科目名"
            szVal = "自由入力欄" + CStr(nAdd) + "_金額"

            itemExpVal(xw, szName, szCol1)
            itemExpVal(xw, szVal, szCol4)

            nAdd = nAdd + 1
        Loop
        Return True
    End Function

    ''' <summary>
    ''' szFnameRow is a bare file name resolved against the temp folder. Every line is written under
    ''' the same element name szTitle, so two lines give two sibling elements with that name, and an
    ''' empty file writes nothing. Only the fourth field is used, but each line still needs four
    ''' fields.
    ''' </summary>
    Private Function gokeiExport(ByRef xw As Xml.XmlWriter, szFnameRow As String, szTitle As String) As Boolean

        Dim szCol1 As String = ""
        Dim szCol4 As String = ""

        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        Dim szFnameRowLoc As String = szTmpFolder + szFnameRow
        Dim srRow As New System.IO.StreamReader(szFnameRowLoc, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            Do While srRow.Peek() > -1
                Dim vals() As String = srRow.ReadLine().Split(","c)
                szCol1 = szTitle
                szCol4 = vals(3)

                itemExpVal(xw, szCol1, szCol4)
            Loop
        Finally
            srRow.Close()
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Writes &lt;name&gt;value&lt;/name&gt;. The writer escapes the value, but the name must
    ''' already be a legal XML name.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, szCntName As String, szVal As String) As Boolean
        xw.WriteElementString(szCntName, szVal)
        Return True

    End Function
End Module
