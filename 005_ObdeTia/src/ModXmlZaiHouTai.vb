' Builds the corporate balance-sheet XML at ObdeTia.ModMain.szgXmlFname from comma-separated
' Shift_JIS text files in the temp folder. makeZaiHouTaiXmlFile opens the nested section elements
' in a fixed order. Inside each section it calls one export function that reads its own file line
' by line. That function passes column 2 as the element name and column 3 as its text to
' itemExpVal, which drops empty values. Some sections also read a companion add file, whose lines
' addRowExport writes as numbered 自由入力欄 elements right after one marker row. Every section
' function writes into whatever element is open on the shared XmlWriter, so the start and end
' calls here decide where its output lands.
Option Strict Off
Option Explicit On
Module ModXmlZaiHouTai


    ''' <summary>
    ''' Returns True only after the whole document is written. An exception from a missing input
    ''' file, a short line or an invalid element name passes out through the Finally, which still
    ''' closes the writer and the SinRow.txt reader. XmlWriter.Create replaces any existing file at
    ''' the contents path.
    ''' </summary>
    Public Function makeZaiHouTaiXmlFile() As Boolean

        '//================================================
        '//概要　：出力処理のカス
        '//================================================

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szPageFullPath As String = szTmpPath & "SinPage.txt" ' 入力元ファイルパス
        Const sFnameInRow As String = "SinRow.txt"
        Dim szRowFullPath As String = szTmpPath & sFnameInRow   ' 入力元ファイルパス

        Dim szContentsPath As String = ObdeTia.ModMain.szgXmlFname ' ****_contents.xml


        ' The StreamReader constructor throws when SinRow.txt is missing, and this runs before the
        ' Try, so in that case no writer is created.
        Dim sr2 As New System.IO.StreamReader(szRowFullPath, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim myXws As System.Xml.XmlWriterSettings = ObdeTia.ModXmlWriter.getXwSetting()
        Dim xw As Xml.XmlWriter = Nothing
        Try
            xw = Xml.XmlWriter.Create(szContentsPath, myXws)

            ' ヘッダ部を書き込み
            xw.WriteStartElement("申請書")

            ' Each WriteStartElement from here on is paired with a later WriteEndElement, and the
            ' section functions write only children of the open element. Adding or removing one
            ' start or end call therefore shifts every later close.
            xw.WriteStartElement("貸借対照表_法人")
            xw.WriteStartElement("資産の部")

            xw.WriteStartElement("流動資産")
            '資産_流動資産 出力
            ryudoSisanExport(xw)

            xw.WriteEndElement() ' </流動資産>

            xw.WriteStartElement("固定資産")

            xw.WriteStartElement("有形固定資産")
            yukeiKoteiSisanExport(xw)

            xw.WriteEndElement() ' </有形固定資産>

            xw.WriteStartElement("無形固定資産")
            mukeiKoteiSisanExport(xw)
            xw.WriteEndElement() ' </無形固定資産>

            xw.WriteStartElement("投資その他の資産")
            tosiSonotaSisanExport(xw)
            xw.WriteEndElement() ' </投資その他の資産>

            '固定資産合計
            gokeiExport(xw, "SinRowKSG.txt") ' </固定資産合計>

            xw.WriteEndElement() ' </固定資産>

            xw.WriteStartElement("繰延資産")
            '繰延資産
            kurinobeSisanExport(xw)
            xw.WriteEndElement() ' </繰延資産>

            '資産の額合計
            gokeiExport(xw, "SinRowSG.txt") ' </資産合計>
            xw.WriteEndElement() ' </資産の部>

            xw.WriteStartElement("負債の部")
            xw.WriteStartElement("流動負債")
            '流動負債
            ryudoFusaiExport(xw)
            xw.WriteEndElement() ' </流動負債>

            xw.WriteStartElement("固定負債")
            '固定負債
            koteiFusaiExport(xw)
            xw.WriteEndElement() ' </固定負債>

            '負債の額合計
            gokeiExport(xw, "SinRowFG.txt") ' </負債合計>
            xw.WriteEndElement() ' </負債の部>

            xw.WriteStartElement("純資産の部")
            xw.WriteStartElement("株主資本")
            '純資産_株主資本
            kabunusiSihonExport(xw)
            xw.WriteEndElement() ' </株主資本>

            xw.WriteStartElement("評価換算差額等")
            '純資産_評価換算差額等
            hyokaKanzanExport(xw)
            xw.WriteEndElement() ' </評価換算差額等>

            '純資産額合計
            gokeiExport(xw, "SinRowJSY.txt") ' <純資産額合計>
            ' The two net-asset total files are written back to back inside 純資産の部, SinRowJSY.txt
            ' first, so their elements follow 評価換算差額等 in that order.
            gokeiExport(xw, "SinRowJSG.txt") ' <純資産額合計>

            xw.WriteEndElement() ' </純資産の部>

            '負債及び純資産の額
            gokeiExport(xw, "SinRowFJG.txt") ' <負債及び純資産の額>

            xw.WriteEndElement() ' </貸借対照表_法人>

            xw.WriteEndElement() ' </申請書>

            xw.Flush() 'バッファリングされているコンテンツを書き込む
            Return True

        Finally
            ' xw is still Nothing when XmlWriter.Create throws, so this check keeps Close from
            ' raising a second error that would hide the first.
            If xw IsNot Nothing Then xw.Close()
            sr2.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes one element named szCntName holding szVal, but only when szVal is non-empty; a blank
    ''' amount leaves no element at all. szCntName must be a valid XML name or the writer throws.
    ''' Example: ("現金預金","1500") gives &lt;現金預金&gt;1500&lt;/現金預金&gt;, while ("現金預金","") writes
    ''' nothing. Always returns True.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean

        '//================================================
        '//概要　：内容の出力処理
        '//================================================

        If szVal.Length > 0 Then
            xw.WriteElementString(szCntName, szVal)
        End If

        itemExpVal = True

    End Function

    ''' <summary>
    ''' Copies every line of SinRowJHK.txt into the open 評価換算差額等 element. Columns 0 and 1 are not
    ''' read here.
    ''' </summary>
    Private Function hyokaKanzanExport(ByRef xw As Xml.XmlWriter) As Boolean

        '//================================================
        '//概要　：内容の出力処理
        '//================================================

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szHyokaKanzanPath As String = szTmpPath & "SinRowJHK.txt" ' 入力元ファイルパス
        Dim sr As New System.IO.StreamReader(szHyokaKanzanPath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

        ' Peek returns -1 only at the end of the stream, so an empty file writes nothing.
        Do While sr.Peek() > -1

            Dim splittedLine() As String           ' 分割した文字列を格納する
            ' Split gives a zero-based array, so each line needs at least four comma-separated
            ' fields, or reading index 3 throws IndexOutOfRangeException.
            splittedLine = sr.ReadLine.Split(",")

            s1 = splittedLine(2)
            s2 = splittedLine(3)

            itemExpVal(xw, s1, s2)

        Loop

        Finally
            sr.Close()
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Writes SinRowJKS.txt into the open 株主資本 element. Rows whose column 0 is the 準備金 or 積立金 key
    ''' are written under fixed names, and only the first of each counts. Every other row is written
    ''' under its own column-2 name, and specific column-2 names open and close 資本剰余金 and 利益剰余金
    ''' wrapper elements.
    ''' </summary>
    Private Function kabunusiSihonExport(ByRef xw As Xml.XmlWriter) As Boolean

        '//================================================
        '//概要　：内容の出力処理
        '//================================================

        Dim s0 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s1 As String = ""    ' 第二引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szKabunusiSihonPath As String = szTmpPath & "SinRowJKS.txt" ' 入力元ファイルパス
        Dim sr As New System.IO.StreamReader(szKabunusiSihonPath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
        ' iH and iT stay 0 until the first matching row is written. A second 準備金 or 積立金 row is
        ' then dropped entirely, value included.
        Dim iH As Long = 0  '準備金
        Dim iT As Long = 0  '積立金


        Do While sr.Peek() > -1

            Dim splittedLine() As String           ' 分割した文字列を格納する
            splittedLine = sr.ReadLine.Split(",")


            s0 = splittedLine(0)
            s1 = splittedLine(2)
            s2 = splittedLine(3)


            ' Example: the line 純資産株主資本利益剰余金その他利益剰余金準備金,x,別途準備金,300 gives <準備金_科目名>別途準備金</準備金_科目名>
            ' and <準備金_金額>300</準備金_金額>. These land inside whichever wrapper is open when the row
            ' appears.
            If s0 = "純資産株主資本利益剰余金その他利益剰余金準備金" Then

                If iH = 0 Then
                    itemExpVal(xw, "準備金_科目名", s1)
                    itemExpVal(xw, "準備金_金額", s2)

                    iH = iH + 1
                End If

            ElseIf s0 = "純資産株主資本利益剰余金その他利益剰余金積立金" Then

                If iT = 0 Then
                    itemExpVal(xw, "積立金_科目名", s1)
                    itemExpVal(xw, "積立金_金額", s2)
                    iT = iT + 1
                End If

            Else

                ' The wrapper opens before the row's own element is written, so 資本準備金 or 利益準備金
                ' becomes the first child of its wrapper. The wrapper opens even when the amount
                ' is blank.
                If s1 = "資本準備金" Then
                    xw.WriteStartElement("資本剰余金")
                ElseIf s1 = "利益準備金" Then
                    xw.WriteStartElement("利益剰余金")
                End If



                itemExpVal(xw, s1, s2)


                ' The wrapper closes after the row is written, so 資本剰余金合計 is the last child of
                ' 資本剰余金, and 自己株式申込証拠金 ends whichever element is open at that point. The file must
                ' put each opener before its closer. An unmatched close ends 株主資本 itself and
                ' misaligns every later WriteEndElement in makeZaiHouTaiXmlFile.
                If s1 = "資本剰余金合計" Then
                    xw.WriteEndElement()
                ElseIf s1 = "自己株式申込証拠金" Then
                    xw.WriteEndElement()
                End If


            End If

        Loop

        Finally
            sr.Close()
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Streams SinRowKF.txt one line per call to koteiFusaiRowExport. The SinRowKFadd.txt reader
    ''' and the iKC counter are shared across those calls. Both files must exist, even when no 引当金
    ''' row occurs.
    ''' </summary>
    Private Function koteiFusaiExport(ByRef xw As Xml.XmlWriter) As Boolean


        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szRowPath As String = szTmpPath & "SinRowKF.txt" ' 入力元ファイルパス
        Const szRFadd As String = "SinRowKFadd.txt"
        Dim szRFaddFullPath As String = szTmpPath & szRFadd ' 入力元ファイルパス
        Dim sr As New System.IO.StreamReader(szRowPath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            ' Opened inside the outer Try, so if the add file is missing, sr is still closed by
            ' the outer Finally.
            Dim sradd As New System.IO.StreamReader(szRFaddFullPath, System.Text.Encoding.GetEncoding("shift_jis"))
            Try


        ' iKC is passed ByRef, so the row function's increment carries over to later rows of the
        ' same section.
        Dim iKC As Long = 0

        ' Row 固定負債
        Do While sr.Peek() > -1

            ' 一行処理
            Call koteiFusaiRowExport(xw, sr, sradd, iKC)

        Loop

            Finally
                sradd.Close()
            End Try
        Finally
            sr.Close()
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Consumes exactly one line of srRow; the caller has already checked Peek. For the 負債固定負債引当金
    ''' row it writes 引当金_科目名 and 引当金_金額 from columns 2 and 3, then lets addRowExport drain
    ''' srRowAdd. Any other row becomes one element named by column 2.
    ''' </summary>
    Private Function koteiFusaiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader, ByRef iCount As Long) As Boolean


        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数
        Dim splittedLine() As String           ' 分割した文字列を格納する
        splittedLine = srRow.ReadLine.Split(",")

        Dim strSort As String = splittedLine(0)

        If strSort = "負債固定負債引当金" Then

            If iCount = 0 Then
                s1 = splittedLine(2)
                s2 = splittedLine(3)
                itemExpVal(xw, "引当金_科目名", s1)
                itemExpVal(xw, "引当金_金額", s2)

                ' iCount is now 1, so a second 引当金 row skips the header pair. Its addRowExport
                ' call finds the add reader already at its end and writes nothing.
                iCount = iCount + 1
            End If

            '引当金内訳
            If addRowExport(xw, srRowAdd) = False Then
                ' error
            End If

        Else

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

        End If


        Return True

    End Function

    ''' <summary>
    ''' Writes each line of the named total file as one element inside whatever element is open, so
    ''' the caller's position alone decides the nesting.
    ''' </summary>
    Private Function gokeiExport(ByRef xw As Xml.XmlWriter, ByVal szFnameRow As String) As Boolean
        ' 合計行 出力
        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szHENMOKURPath As String = szTmpPath & szFnameRow ' 入力元ファイルパス

        ' The total file must exist, even if empty, because the StreamReader constructor throws
        ' when it is missing.
        Dim sr As New System.IO.StreamReader(szHENMOKURPath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

        Do While sr.Peek() > -1

            Dim splittedLine() As String           ' 分割した文字列を格納する
            splittedLine = sr.ReadLine.Split(",")

            s1 = splittedLine(2)
            s2 = splittedLine(3)

            itemExpVal(xw, s1, s2)

        Loop


        Finally
            sr.Close()
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Same flow as koteiFusaiExport, using SinRowRF.txt and SinRowRFadd.txt.
    ''' </summary>
    Private Function ryudoFusaiExport(ByRef xw As Xml.XmlWriter) As Boolean

        '流動負債行

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szRowPath As String = szTmpPath & "SinRowRF.txt" ' 入力元ファイルパス
        Const szRFadd As String = "SinRowRFadd.txt"
        Dim szRFaddFullPath As String = szTmpPath & szRFadd ' 入力元ファイルパス
        Dim sr As New System.IO.StreamReader(szRowPath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            Dim sradd As New System.IO.StreamReader(szRFaddFullPath, System.Text.Encoding.GetEncoding("shift_jis"))
            Try


        Dim iKC As Long = 0

        ' Row 流動負債
        Do While sr.Peek() > -1

            ' 一行処理
            Call ryudoFusaiRowExport(xw, sr, sradd, iKC)

        Loop

            Finally
                sradd.Close()
            End Try
        Finally
            sr.Close()
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Same rule as koteiFusaiRowExport with 負債流動負債引当金 as the marker row: the header pair is
    ''' written once per section through iCount, and the add rows follow the first marker row.
    ''' </summary>
    Private Function ryudoFusaiRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader, ByRef iCount As Long) As Boolean

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数
        Dim splittedLine() As String           ' 分割した文字列を格納する
        splittedLine = srRow.ReadLine.Split(",")

        Dim strSort As String = splittedLine(0)

        If strSort = "負債流動負債引当金" Then

            If iCount = 0 Then

                s1 = splittedLine(2)
                s2 = splittedLine(3)
                itemExpVal(xw, "引当金_科目名", s1)
                itemExpVal(xw, "引当金_金額", s2)

                iCount = iCount + 1
            End If

            '引当金内訳
            If addRowExport(xw, srRowAdd) = False Then
                ' error
            End If

        Else

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

        End If


        Return True

    End Function


    ''' <summary>
    ''' Copies SinRowKS.txt line by line into 繰延資産, with no marker row and no add file.
    ''' </summary>
    Private Function kurinobeSisanExport(ByRef xw As Xml.XmlWriter) As Boolean

        ' 繰延資産行

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim szKURINOBERowPath As String = szTmpPath & "SinRowKS.txt" ' 入力元ファイルパス

        Dim sr As New System.IO.StreamReader(szKURINOBERowPath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

        Do While sr.Peek() > -1

            Dim splittedLine() As String           ' 分割した文字列を格納する
            splittedLine = sr.ReadLine.Split(",")

            s1 = splittedLine(2)
            s2 = splittedLine(3)

            itemExpVal(xw, s1, s2)

        Loop

        Finally
            sr.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Streams SinRowTSS.txt through tosiSonotaSisanRowExport, with SinRowTSSadd.txt as the
    ''' breakdown source. No counter is kept here, and both files must exist.
    ''' </summary>
    Private Function tosiSonotaSisanExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)

        Dim szTSSpath As String = szTmpPath & "SinRowTSS.txt" ' 入力元ファイルパス

        Const szTSSadd As String = "SinRowTSSadd.txt"
        Dim szTSSaddFullPath As String = szTmpPath & szTSSadd ' 入力元ファイルパス

        Dim sr As New System.IO.StreamReader(szTSSpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            Dim sradd As New System.IO.StreamReader(szTSSaddFullPath, System.Text.Encoding.GetEncoding("shift_jis"))
            Try


        Do While sr.Peek() > -1

            ' 一行処理
            Call tosiSonotaSisanRowExport(xw, sr, sradd)

        Loop


            Finally
                sradd.Close()
            End Try
        Finally
            sr.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Both branches write the row the same way. The 繰延税金資産 marker row additionally pulls every
    ''' remaining line of the add file in directly after it.
    ''' </summary>
    Private Function tosiSonotaSisanRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数
        Dim splittedLine() As String           ' 分割した文字列を格納する
        splittedLine = srRow.ReadLine.Split(",")

        Dim strSort As String = splittedLine(0)

        If strSort = "資産固定資産投資その他の資産繰延税金資産" Then

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

            If addRowExport(xw, srRowAdd) = False Then
                ' error
            End If

        Else

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

        End If


        Return True

    End Function

    ''' <summary>
    ''' Same flow as tosiSonotaSisanExport, reading SinRowMKS.txt and SinRowMKSadd.txt.
    ''' </summary>
    Private Function mukeiKoteiSisanExport(ByRef xw As Xml.XmlWriter) As Boolean


        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)

        Dim szMKSpath As String = szTmpPath & "SinRowMKS.txt" ' 入力元ファイルパス

        Const szMKSadd As String = "SinRowMKSadd.txt"
        Dim szMKSaddFullPath As String = szTmpPath & szMKSadd ' 入力元ファイルパス

        Dim sr As New System.IO.StreamReader(szMKSpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            Dim sradd As New System.IO.StreamReader(szMKSaddFullPath, System.Text.Encoding.GetEncoding("shift_jis"))
            Try


        Do While sr.Peek() > -1

            ' 一行処理
            Call mukeiKoteiSisanRowExport(xw, sr, sradd)

        Loop


            Finally
                sradd.Close()
            End Try
        Finally
            sr.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' The リース資産 row is the marker after which addRowExport writes the breakdown. All other rows
    ''' are plain elements.
    ''' </summary>
    Private Function mukeiKoteiSisanRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数
        Dim splittedLine() As String           ' 分割した文字列を格納する
        splittedLine = srRow.ReadLine.Split(",")

        Dim strSort As String = splittedLine(0)

        If strSort = "資産固定資産無形固定資産リース資産" Then

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

            If addRowExport(xw, srRowAdd) = False Then
                ' error
            End If

        Else

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

        End If


        Return True

    End Function

    ''' <summary>
    ''' Copies SinRowYKS.txt line by line into 有形固定資産; no add file is read.
    ''' </summary>
    Private Function yukeiKoteiSisanExport(ByRef xw As Xml.XmlWriter) As Boolean


        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)

        Dim szYKSpath As String = szTmpPath & "SinRowYKS.txt" ' 入力元ファイルパス
        Dim sr As New System.IO.StreamReader(szYKSpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try

        Do While sr.Peek() > -1


            Dim splittedLine() As String           ' 分割した文字列を格納する

            splittedLine = sr.ReadLine.Split(",")

            s1 = splittedLine(2)
            s2 = splittedLine(3)


            itemExpVal(xw, s1, s2)

        Loop

        Finally
            sr.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Streams SinRowRS.txt one line per call, sharing the SinRowRSadd.txt reader. Both files must
    ''' exist.
    ''' </summary>
    Private Function ryudoSisanExport(ByRef xw As Xml.XmlWriter) As Boolean

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szRSSpath As String = szTmpPath & "SinRowRS.txt" ' 入力元ファイルパス

        Const szRSadd As String = "SinRowRSadd.txt"
        Dim szRSaddFullPath As String = szTmpPath & szRSadd ' 入力元ファイルパス

        Dim sr As New System.IO.StreamReader(szRSSpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Try
            Dim sradd As New System.IO.StreamReader(szRSaddFullPath, System.Text.Encoding.GetEncoding("shift_jis"))
            Try

        Do While sr.Peek() > -1

            ' 一行処理
            Call ryudoSisanRowExport(xw, sr, sradd)

        Loop

            Finally
                sradd.Close()
            End Try
        Finally
            sr.Close()
        End Try

        Return True

    End Function


    ''' <summary>
    ''' The 前払費用 row is written, then followed by every remaining add-file line. Other rows are
    ''' plain elements.
    ''' </summary>
    Private Function ryudoSisanRowExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数
        Dim splittedLine() As String           ' 分割した文字列を格納する
        splittedLine = srRow.ReadLine.Split(",")

        Dim strSort As String = splittedLine(0)

        If strSort = "資産流動資産前払費用" Then

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

            If addRowExport(xw, srRowAdd) = False Then
                ' error
            End If

        Else

            s1 = splittedLine(2)
            s2 = splittedLine(3)
            itemExpVal(xw, s1, s2)

        End If


        Return True

    End Function

    ''' <summary>
    ''' Reads srRowAdd to its end and writes each line as the pair 自由入力欄N_科目名 (column 2) and
    ''' 自由入力欄N_金額 (column 3), with N counting from 1 on each call. Because it drains the reader,
    ''' only the first call per section writes anything. Always returns True.
    ''' </summary>
    Private Function addRowExport(ByRef xw As Xml.XmlWriter, ByRef srRowAdd As System.IO.StreamReader) As Boolean

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim iC As Long = 1

        Dim sHeaderKMK As String = ""
        Dim sHeaderKIN As String = ""

        Do While srRowAdd.Peek() > -1

            Dim splittedLine() As String           ' 分割した文字列を格納する
            splittedLine = srRowAdd.ReadLine.Split(",")

            s1 = splittedLine(2)
            s2 = splittedLine(3)


            sHeaderKMK = "自由入力欄" & iC & "_科目名"
            sHeaderKIN = "自由入力欄" & iC & "_金額"


            itemExpVal(xw, sHeaderKMK, s1)
            itemExpVal(xw, sHeaderKIN, s2)


            ' iC advances even when both values are blank and nothing was written, so N follows
            ' the line's position. Example: a blank second line followed by a filled third line
            ' gives 自由入力欄3, not 自由入力欄2.
            iC = iC + 1

        Loop


        Return True

    End Function


End Module
