''' <summary>
''' Builds the individual balance-sheet XML file at ModMain.szgXmlFname from comma-separated
''' Shift_JIS row files in the temp folder. makeZaiKojTaiXmlFile opens the writer and the nested
''' element frame, then passes the same XmlWriter to one exporter per section. Each exporter reads
''' its own file and writes flat elements inside whatever element is currently open, so the call
''' order fixes the element order in the output. Rows use column 0 as a key, column 2 as a title and
''' column 3 as an amount. Four of the section exporters also drain a companion "add" file of
''' free-entry rows after a chosen key row.
''' </summary>
Module ModZaiKojTai

    Public Function makeZaiKojTaiXmlFile() As Boolean

        '対象ファイル名取得
        Dim szPathTarget As String = ""
        Dim szFnamePages As String = ""
        Dim szFnameRow As String = ""

        ' The folder path is passed to AppendBackslash before file names are concatenated onto it;
        ' every exporter below builds its paths the same way.
        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFnamePages = String.Concat(szPathTarget, "SinPage.txt")
        szFnameRow = String.Concat(szPathTarget, "SinRow.txt")

        '出力ファイル名　
        Dim szFnameExp As String = ""
        szFnameExp = ModMain.szgXmlFname

        Dim sr As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xw As System.Xml.XmlWriter = Nothing

        Try
            'XMLWrite初期化
            Dim xwSetting As Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()

            'XMLファイル書き込み
            xw = System.Xml.XmlWriter.Create(szFnameExp, xwSetting)

            xw.WriteStartElement("申請書")
            xw.WriteStartElement("貸借対照表_個人")
            xw.WriteStartElement("資産の部")
            ' Each section element is opened and closed around its exporter on one line, so an
            ' exporter must leave the writer at the depth it found it; the exporters only write
            ' complete leaf elements, which keeps that true.
            xw.WriteStartElement("流動資産") : ryudoSisanExport(xw) : xw.WriteEndElement()
            xw.WriteStartElement("固定資産") : koteiSisanExport(xw) : xw.WriteEndElement()
            ' The asset totals are written after 固定資産 closes but before 資産の部 closes, so they end
            ' up as siblings of the two subsections.
            Call gokeiExport(xw, "SinRowSG.txt") '合計

            xw.WriteEndElement()

            xw.WriteStartElement("負債の部")
            xw.WriteStartElement("流動負債") : ryudoFusaiExport(xw) : xw.WriteEndElement()
            xw.WriteStartElement("固定負債") : koteiFusaiExport(xw) : xw.WriteEndElement()
            Call gokeiExport(xw, "SinRowFG.txt") '合計

            xw.WriteEndElement()

            xw.WriteStartElement("純資産の部") : jyunSisanExport(xw) : xw.WriteEndElement()
            ' Unlike the asset and liability totals, the SinRowFJG totals come after 純資産の部 has
            ' closed, so they sit directly under 貸借対照表_個人.
            Call gokeiExport(xw, "SinRowFJG.txt") '合計

            Call syohizeiKeikeiExport(xw, "SinRowSK.txt")

            xw.WriteEndElement() '貸借対照表_個人 end
            xw.WriteEndElement() '申請書 end
            ' An exception from any exporter skips this Flush and the return and propagates to the
            ' caller, while the Finally block still closes the writer and reader, so the method
            ' either returns True or throws.
            xw.Flush()
        Finally
            If xw IsNot Nothing Then xw.Close()
            sr.Close()

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Writes every row of the given temp file as a 消費税の会計処理の方法 element whose text is column 3. A
    ''' file with several rows produces several elements of the same name, and an empty file writes
    ''' none.
    ''' </summary>
    Private Function syohizeiKeikeiExport(ByRef xw As Xml.XmlWriter, ByVal szFnameRow As String) As Boolean

        Dim szTitle As String = ""

        Dim szPathTarget As String = ""
        Dim szFname As String = "" : szFname = szFnameRow

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFname = String.Concat(szPathTarget, szFnameRow)

        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            Dim tariKariCode As String = ""

            ' Peek returns -1 at end of stream, so the loop runs until the file is exhausted. Each
            ' line needs at least four comma fields, or the array index raises
            ' IndexOutOfRangeException and the whole export stops.
            While sr.Peek() > -1
                Dim buff As String = sr.ReadLine
                Dim arry As String() = buff.Split(","c)

                tariKariCode = arry(2)
                szTitle = arry(3)

                itemExpVal(xw, "消費税の会計処理の方法", szTitle)
            End While
        Finally
            sr.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Every element in the output goes through here. szCntName becomes the element name, so titles
    ''' taken from data rows must be valid XML names or the writer throws; the text value is escaped
    ''' by the writer.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean

        xw.WriteElementString(szCntName, szVal)

        Return True

    End Function

    ''' <summary>
    ''' Writes the equity section: each SinRowJS row becomes an element named by column 2, with
    ''' column 3 as its text, in file order.
    ''' </summary>
    Private Function jyunSisanExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szTitle As String = ""
        Dim szVal As String = ""

        '対象ファイル名取得
        Dim szPathTarget As String = ""
        Dim szFname As String = "" : szFname = "SinRowJS.txt"

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFname = String.Concat(szPathTarget, "SinRowJS.txt")

        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

            Dim tariKariCode As String = ""

            While sr.Peek() > -1
                Dim buff As String = sr.ReadLine
                Dim arry As String() = buff.Split(","c)

                tariKariCode = arry(0)
                szTitle = arry(2)
                szVal = arry(3)

                Call itemExpVal(xw, szTitle, szVal)
            End While
        Finally
            sr.Close()
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Fixed liabilities come from SinRowKF, with free-entry rows in SinRowKFadd. Both readers stay
    ''' open across the loop because any row call may consume the add file. iCount is created once
    ''' here and passed ByRef, so the allowance pair is emitted only for the first matching row. The
    ''' add file is opened inside Try so the main reader is still closed if that open fails.
    ''' </summary>
    Private Function koteiFusaiExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ""
        Dim szFnameRow As String = ""
        Dim szFnameRowAdd As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFnameRow = String.Concat(szPathTarget, "SinRowKF.txt")
        szFnameRowAdd = String.Concat(szPathTarget, "SinRowKFadd.txt")

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing

        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim iCount As Long = 0
            While srRow.Peek() > -1
                Call koteiFusaiRowExport(xw, srRow, srRowAdd, iCount)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Consumes exactly one line of srRow per call, which lets the caller's Peek loop terminate.
    ''' For the allowance key row, the first match writes its title and amount under the fixed names
    ''' 引当金_科目名 and 引当金_金額, followed by the free-entry rows; any other row becomes an element named
    ''' by its title.
    ''' </summary>
    Private Function koteiFusaiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader, ByRef iCount As Long) As Boolean


        Dim szTitle As String = ""
        Dim szVal As String = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTar As String = arry(0)

        If buffTar = "負債固定負債引当金" Then
            If iCount = 0 Then
                szTitle = arry(2)
                szVal = arry(3)

                itemExpVal(xw, "引当金_科目名", szTitle)
                itemExpVal(xw, "引当金_金額", szVal)

                iCount = iCount + 1
            End If

            ' addRowExport reads srRowAdd to its end, so only the first allowance row emits
            ' free-entry elements; a later matching row finds the reader exhausted and writes
            ' nothing more.
            If addRowExport(xw, srRowAdd) Then

            End If
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes each row of a totals file as an element named by column 2 with column 3 as its text;
    ''' the element lands inside whichever element the caller has open.
    ''' </summary>
    Private Function gokeiExport(ByRef xw As Xml.XmlWriter, ByVal szFnameRow As String) As Boolean

        Dim szTitle As String = ""
        Dim wstrVAL As String = ""

        Dim szPathTarget As String = ""
        Dim szFname As String = "" : szFname = szFnameRow

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFname = String.Concat(szPathTarget, szFnameRow)

        Dim sr As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))

        Try
            While sr.Peek() > -1
                Dim buff As String = sr.ReadLine
                Dim arry As String() = buff.Split(","c)

                szTitle = arry(2)
                wstrVAL = arry(3)

                itemExpVal(xw, szTitle, wstrVAL)
            End While
        Finally
            sr.Close()
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Same shape as koteiFusaiExport but for current liabilities: it reads SinRowRF and
    ''' SinRowRFadd and shares one iCount across all rows.
    ''' </summary>
    Private Function ryudoFusaiExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ""
        Dim szFnameRow As String = ""
        Dim szFnameRowAdd As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFnameRow = String.Concat(szPathTarget, "SinRowRF.txt")
        szFnameRowAdd = String.Concat(szPathTarget, "SinRowRFadd.txt")

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing

        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim iCount As Long = 0
            While srRow.Peek() > -1
                Call ryudoFusaiRowExport(xw, srRow, srRowAdd, iCount)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Mirrors koteiFusaiRowExport with the key 負債流動負債引当金. The first such row writes 引当金_科目名 and
    ''' 引当金_金額, and the free-entry rows from the add file follow it.
    ''' </summary>
    Private Function ryudoFusaiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader, ByRef iCount As Long) As Boolean

        Dim szTitle As String = ""
        Dim szVal As String = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTar As String = arry(0)

        If buffTar = "負債流動負債引当金" Then
            If iCount = 0 Then
                szTitle = arry(2)
                szVal = arry(3)

                itemExpVal(xw, "引当金_科目名", szTitle)
                itemExpVal(xw, "引当金_金額", szVal)

                iCount = iCount + 1
            End If

            If addRowExport(xw, srRowAdd) Then

            End If
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fixed assets come from SinRowKS, with free-entry rows in SinRowKSadd. No counter is kept
    ''' here, because the key row is written under its own title rather than under fixed names.
    ''' </summary>
    Private Function koteiSisanExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ""
        Dim szFnameRow As String = ""
        Dim szFnameRowAdd As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFnameRow = String.Concat(szPathTarget, "SinRowKS.txt")
        szFnameRowAdd = String.Concat(szPathTarget, "SinRowKSadd.txt")

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing

        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call koteiSisanRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Both branches write the row under its column 2 title. The key row 資産固定資産破産更生債権等 is
    ''' additionally followed by all free-entry rows, which are placed immediately after it in the
    ''' output.
    ''' </summary>
    Private Function koteiSisanRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim szTitle As String = ""
        Dim szVal As String = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTar As String = arry(0)

        If buffTar = "資産固定資産破産更生債権等" Then
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            If addRowExport(xw, srRowAdd) Then

            End If
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function


    ''' <summary>
    ''' Current assets come from SinRowRS, and the free-entry rows from SinRowRSadd are inserted
    ''' after the 資産流動資産材料貯蔵品 row.
    ''' </summary>
    Private Function ryudoSisanExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szPathTarget As String = ""
        Dim szFnameRow As String = ""
        Dim szFnameRowAdd As String = ""

        szPathTarget = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPathTarget)
        szFnameRow = String.Concat(szPathTarget, "SinRowRS.txt")
        szFnameRowAdd = String.Concat(szPathTarget, "SinRowRSadd.txt")

        Dim srRow As New System.IO.StreamReader(szFnameRow, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim srRowAdd As System.IO.StreamReader = Nothing

        Try
            srRowAdd = New System.IO.StreamReader(szFnameRowAdd, System.Text.Encoding.GetEncoding("shift_jis"))

            While srRow.Peek() > -1
                Call ryudoSisanRowExport(xw, srRow, srRowAdd)
            End While
        Finally
            If srRowAdd IsNot Nothing Then srRowAdd.Close()
            srRow.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads one line per call. If the key row never appears, the add file is left unread and its
    ''' rows are not exported.
    ''' </summary>
    Private Function ryudoSisanRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim szTitle As String = ""
        Dim szVal As String = ""

        Dim buff As String = srRow.ReadLine
        Dim arry As String() = buff.Split(","c)

        Dim buffTar As String = arry(0)

        If buffTar = "資産流動資産材料貯蔵品" Then
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)

            If addRowExport(xw, srRowAdd) Then

            End If
        Else
            szTitle = arry(2)
            szVal = arry(3)

            itemExpVal(xw, szTitle, szVal)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Reads every remaining line of srRowAdd and writes each one as a numbered pair of elements,
    ''' with the title from column 2 and the amount from column 3. The counter starts at 1 on each
    ''' call, so an add file with two rows gives 自由入力欄1_科目名, 自由入力欄1_金額, 自由入力欄2_科目名, 自由入力欄2_金額. An
    ''' empty file writes nothing.
    ''' </summary>
    Private Function addRowExport(ByRef xw As Xml.XmlWriter, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim szTitle As String = ""
        Dim szVal As String = ""

        Dim iCount As Long = 1

        Dim wszTitleCnt As String = ""
        Dim wszValCnt As String = ""

        While srRowAdd.Peek() > -1
            Dim buff As String = srRowAdd.ReadLine
            Dim arry As String() = buff.Split(","c)

            szTitle = arry(2)
            szVal = arry(3)

            ' Concatenating the Long counter with & turns it into decimal text, so the tenth row
            ' yields 自由入力欄10_科目名.
            wszTitleCnt = "自由入力欄" & iCount & "_科目名"
            wszValCnt = "自由入力欄" & iCount & "_金額"

            itemExpVal(xw, wszTitleCnt, szTitle)
            itemExpVal(xw, wszValCnt, szVal)
            iCount = iCount + 1

        End While

        Return True

    End Function

End Module
