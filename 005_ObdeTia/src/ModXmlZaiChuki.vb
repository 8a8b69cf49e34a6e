''' <summary>
''' Builds the 注記表 XML document under a 申請書 root from three Shift_JIS text files in the temporary
''' folder, one file per section, and writes it to the file named by ModMain.szgXmlFname.
''' makeZaiChukiXmlFile opens the readers and the writer, then passes each reader to its section
''' writer in a fixed order. Each section writer reads its lines strictly in sequence, so a line's
''' meaning comes only from its position in the file. Every line is split on commas, and the field
''' at index 1 is the value. Most blank values are dropped rather than written as empty elements.
''' </summary>
Module ModXmlZaiChuki
    Public Function makeZaiChukiXmlFile() As Boolean
        Dim szTmpFolder As String = GetTmpFolder()
        AppendBackslash(szTmpFolder)
        Dim srcChuki1 As String = szTmpFolder & "SinRow1.txt"
        Dim srcChuki2 As String = szTmpFolder & "SinRow2.txt"
        Dim srcChuki3 As String = szTmpFolder & "SinRow3.txt"

        Dim tergetFile As String = ModMain.szgXmlFname

        Dim srRow1 As IO.StreamReader = Nothing
        Dim srRow2 As IO.StreamReader = Nothing
        Dim srRow3 As IO.StreamReader = Nothing

        Dim xwSetting As Xml.XmlWriterSettings = ModXmlWriter.getXwSetting()
        Dim xw As Xml.XmlWriter = Nothing

        ' There is no Catch, so a missing input file, a short file or an XML write error reaches
        ' the caller; True is returned only after all three sections have been written and
        ' flushed.
        Try
            ' Each variable starts as Nothing, so if a later open fails, the Finally block still
            ' closes the readers that were already opened.
            srRow1 = New IO.StreamReader(srcChuki1, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow2 = New IO.StreamReader(srcChuki2, System.Text.Encoding.GetEncoding("shift_jis"))
            srRow3 = New IO.StreamReader(srcChuki3, System.Text.Encoding.GetEncoding("shift_jis"))
            xw = Xml.XmlWriter.Create(tergetFile, xwSetting)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("注記表")
            ' The three section writers must stay in this order because they emit the children of
            ' 注記表 in document order; each one reads only its own file.
            chuki1Export(xw, srRow1)
            chuki2Export(xw, srRow2)
            chuki3Export(xw, srRow3)
            xw.WriteEndElement()
            xw.WriteEndElement()
            xw.Flush()
            Return True
        Finally
            ' The output file is closed even after an exception, so a failed run can leave a
            ' partly written file at szgXmlFname.
            If xw IsNot Nothing Then xw.Close()
            If srRow3 IsNot Nothing Then srRow3.Close()
            If srRow2 IsNot Nothing Then srRow2.Close()
            If srRow1 IsNot Nothing Then srRow1.Close()
        End Try
    End Function

#Region "Xml出力:注記表1"
    ''' <summary>
    ''' The first three lines of SinRow1 hold values that belong further down the XML. They are read
    ''' up front and written later at their own positions. Every other line is read and written in
    ''' one step, so the file holds these three lines, then the getSetContent items in call order.
    ''' </summary>
    Private Function chuki1Export(ByRef xw As Xml.XmlWriter, ByRef srRow As IO.StreamReader) As Boolean
        Dim szSzeisuru As String = ""
        Dim szUkeYaku As String = ""
        Dim szUrakaeYaku As String = ""

        ' Each line must contain a comma: without one, Split returns a one-element array and index
        ' 1 throws. At end of file, ReadLine returns Nothing and the Split call throws.
        szSzeisuru = srRow.ReadLine.Split(",")(1)
        szUkeYaku = srRow.ReadLine.Split(",")(1)
        szUrakaeYaku = srRow.ReadLine.Split(",")(1)

        getSetContent(xw, srRow, "継続企業の前提に重要な疑義を生じさせるような事象又は状況")
        getSetContent(xw, srRow, "重要な会計方針_資産の評価基準及び評価方法")
        getSetContent(xw, srRow, "重要な会計方針_固定資産の減価償却の方法")
        getSetContent(xw, srRow, "重要な会計方針_引当金の計上基準")
        getSetContent(xw, srRow, "重要な会計方針_収益及び費用の計上基準")
        '消費税及び地方消費税に相当する額の会計処理の方法は２つの選択定型で記載
        xw.WriteElementString("重要な会計方針_消費税及び地方消費税に相当する額の会計処理の方法1", szSzeisuru)
        getSetContent(xw, srRow, "重要な会計方針_消費税及び地方消費税に相当する額の会計処理の方法2")
        getSetContent(xw, srRow, "重要な会計方針_基本となる重要な事項")
        getSetContent(xw, srRow, "会計方針の変更")
        getSetContent(xw, srRow, "表示方法の変更")
        getSetContent(xw, srRow, "会計上の見積り")
        getSetContent(xw, srRow, "会計上の見積りの変更")
        getSetContent(xw, srRow, "誤謬の訂正")
        getSetContent(xw, srRow, "貸借対照表関係_担保に供している資産の内容及びその金額")
        getSetContent(xw, srRow, "貸借対照表関係_担保に係る債務の金額")
        xw.WriteElementString("貸借対照表関係_受取手形割引高", szUkeYaku)
        xw.WriteElementString("貸借対照表関係_裏書手形譲渡高", szUrakaeYaku)

        getSetContent(xw, srRow, "貸借対照表関係_保証債務手形遡求債務重要な係争事件に係る損害賠償義務等の内容及び金額")
        getSetContent(xw, srRow, "貸借対照表関係_関係会社に対する短期金銭債権及び長期金銭債権並びに短期金銭債務及び長期金銭債務")
        getSetContent(xw, srRow, "貸借対照表関係_取締役監査役及び執行役との間の取引による取締役監査役及び執行役に対する金銭債権及び金銭債務")
        getSetContent(xw, srRow, "貸借対照表関係_親会社株式の各表示区分別の金額")
        getSetContent(xw, srRow, "貸借対照表関係_工事損失引当金に対応する未成工事支出金の金額")
        getSetContent(xw, srRow, "損益計算書関係_売上高のうち関係会社に対する部分")
        getSetContent(xw, srRow, "損益計算書関係_売上原価のうち関係会社からの仕入高")
        getSetContent(xw, srRow, "損益計算書関係_売上原価のうち工事損失引当金繰入額")
        getSetContent(xw, srRow, "損益計算書関係_関係会社との営業取引以外の取引高")
        getSetContent(xw, srRow, "損益計算書関係_研究開発費の総額")

        getSetContent(xw, srRow, "株主資本等変動計算書関係_事業年度末日における発行済株式の種類及び数")
        getSetContent(xw, srRow, "株主資本等変動計算書関係_事業年度末日における自己株式の種類及び数")
        getSetContent(xw, srRow, "株主資本等変動計算書関係_剰余金の配当")
        getSetContent(xw, srRow, "株主資本等変動計算書関係_事業年度末において発行している新株予約権の目的となる株式の種類及び数")

        getSetContent(xw, srRow, "税効果会計")
        getSetContent(xw, srRow, "リースにより使用する固定資産")

        getSetContent(xw, srRow, "金融商品関係_金融商品の状況")
        getSetContent(xw, srRow, "金融商品関係_金融商品の時価等")
        getSetContent(xw, srRow, "賃貸等不動産関係_賃貸等不動産の状況")
        getSetContent(xw, srRow, "賃貸等不動産関係_賃貸等不動産の時価")

        Return True
    End Function
#End Region
#Region "Xml出力:注記表2"

    ''' <summary>
    ''' Reads a flag line and a count line, then that many fixed-size record groups; the flag picks
    ''' the element names and the number of fields per record, so the file layout depends on both
    ''' header lines.
    ''' </summary>
    Private Function chuki2Export(ByRef xw As Xml.XmlWriter, ByRef srRow As IO.StreamReader) As Boolean
        Dim szBuf As String = ""
        Dim bAuditDoll As Boolean = False
        Dim cntJ As Long = 0       '繰り返し回数
        Dim cntN As Long = 0       '繰り返し項目の数

        szBuf = srRow.ReadLine.Split(",")(1)
        ' Only the exact text "1" selects the audited layout; anything else, including a blank
        ' field, gives the six-field layout.
        If szBuf = "1" Then
            bAuditDoll = True
        End If
        szBuf = srRow.ReadLine.Split(",")(1)
        ' A non-numeric or blank count leaves cntN at 0; CInt rounds a fractional count, so "2.5"
        ' becomes 2, and a value beyond Integer range throws.
        If IsNumeric(szBuf) Then
            cntN = CInt(szBuf)
        End If
        ' With a count of 0, no 関連当事者 element is written at all and no further lines are read.
        If cntN = 0 Then
            Return True
        End If

        If bAuditDoll = False Then
            xw.WriteStartElement("関連当事者との取引_取引の内容")
            ' Each pass reads six lines, so a count of 3 consumes 2 + 18 = 20 lines in total; the
            ' repeat element is written even when all six values are blank.
            For cntJ = 1 To cntN
                xw.WriteStartElement("関連当事者との取引_取引の内容繰り返し")
                getSetContent(xw, srRow, "種類")
                getSetContent(xw, srRow, "会社等の名称又は氏名")
                getSetContent(xw, srRow, "議決権の所有被所有割合")
                getSetContent(xw, srRow, "関係内容")
                getSetContent(xw, srRow, "科目")
                getSetContent(xw, srRow, "期末残高")
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        Else
            xw.WriteStartElement("関連当事者との取引_会計監査人を設置している会社_取引の内容")
            ' Each pass reads eight lines, adding 取引の内容 and 取引金額, so a count of 2 consumes 2 + 16
            ' = 18 lines.
            For cntJ = 1 To cntN
                xw.WriteStartElement("関連当事者との取引_会計監査人を設置している会社_取引の内容繰り返し")
                getSetContent(xw, srRow, "種類")
                getSetContent(xw, srRow, "会社等の名称又は氏名")
                getSetContent(xw, srRow, "議決権の所有被所有割合")
                getSetContent(xw, srRow, "関係内容")
                getSetContent(xw, srRow, "取引の内容")
                getSetContent(xw, srRow, "取引金額")
                getSetContent(xw, srRow, "科目")
                getSetContent(xw, srRow, "期末残高")
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        End If

        Return True
    End Function
#End Region
#Region "Xml出力:注記表3"
    ''' <summary>
    ''' Reads exactly eight lines from SinRow3 in call order and writes each only when it is
    ''' non-empty; any later lines are ignored.
    ''' </summary>
    Private Function chuki3Export(ByRef xw As Xml.XmlWriter, ByRef srRow As IO.StreamReader) As Boolean
        getSetContent(xw, srRow, "関連当事者との取引_会計監査人を設置している会社_取引条件及び取引条件の決定方針")
        getSetContent(xw, srRow, "関連当事者との取引_会計監査人を設置している会社_取引条件変更内容及び影響内容")
        getSetContent(xw, srRow, "一株当たり情報_一株当たりの純資産額")
        getSetContent(xw, srRow, "一株当たり情報_一株当たりの当期純利益又は当期純損失")
        getSetContent(xw, srRow, "重要な後発事象")
        getSetContent(xw, srRow, "連結配当規制適用の有無")
        getSetContent(xw, srRow, "収益認識関係")
        getSetContent(xw, srRow, "その他")



        Return True
    End Function
#End Region

#Region "汎関数"
    ''' <summary>
    ''' Consumes one line whether or not anything is written, which keeps the reader aligned with
    ''' the call sequence; every call in this module uses the default bWrite of True.
    ''' </summary>
    Private Function getSetContent(ByRef xw As Xml.XmlWriter, _
                                    ByRef srRow As IO.StreamReader, _
                                    ByVal szCntName As String, _
                             Optional ByVal bWrite As Boolean = True) As Boolean
        Dim szBuf As String = ""

        ' Only the second field is used; any further fields on the line are ignored.
        szBuf = srRow.ReadLine.Split(",")(1)
        If szBuf.Length > 0 And bWrite Then
            xw.WriteElementString(szCntName, szBuf)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Writes a value already in hand instead of reading a line, with the same rule of omitting
    ''' empty values; a Nothing value throws on Length.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, _
                                ByVal szCntName As String, _
                                ByVal szVal As String) As Boolean
        If szVal.Length > 0 Then
            xw.WriteElementString(szCntName, szVal)
        End If
        Return True
    End Function

#End Region
End Module
