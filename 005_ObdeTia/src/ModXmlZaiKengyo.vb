' Builds the 兼業事業売上原価報告書 XML at ObdeTia.ModMain.szgXmlFname from SinRow.txt, a Shift_JIS
' comma-separated file in the temp folder. makeZaiKengyoXmlFile opens the root and report elements
' and passes the open reader to kengyoExport. kengyoExport maps each known column-0 key to a fixed
' element name and writes column 3 through itemExpVal.
Option Strict Off
Option Explicit On
Module ModXmlZaiKengyo

    ' 兼業事業売上原価報告書用にXML作成処理を追加
    Public Function makeZaiKengyoXmlFile() As Boolean

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szPageFullPath As String = szTmpPath & "SinPage.txt" ' 入力元ファイルパス

        Const sFnameInRow As String = "SinRow.txt"
        Dim szRowFullPath As String = szTmpPath & sFnameInRow   ' 入力元ファイルパス
        Dim szContentsPath As String = ObdeTia.ModMain.szgXmlFname ' ****_contents.xml

        Dim sr2 As New System.IO.StreamReader(szRowFullPath, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim myXws As System.Xml.XmlWriterSettings = ObdeTia.ModXmlWriter.getXwSetting()
        Dim xw As Xml.XmlWriter = Nothing
        Try
            xw = Xml.XmlWriter.Create(szContentsPath, myXws)

            ' ヘッダ部を書き込み
            xw.WriteStartElement("申請書")


            ' タグはカスタム簿項目名
            xw.WriteStartElement("兼業事業売上原価報告書")

            ' 法人内容出力
            Call kengyoExport(xw, sr2)

            xw.WriteEndElement() ' </兼業事業売上原価報告書>

            xw.WriteEndElement() ' </申請書>

            xw.Flush() 'バッファリングされているコンテンツを書き込む

        Finally
            ' xw is still Nothing if XmlWriter.Create threw, in which case only the reader is
            ' closed before the exception passes out.
            If xw IsNot Nothing Then xw.Close()
            sr2.Close()
        End Try

        Return True

    End Function

    ' 兼業事業売上原価の出力を追加
    Private Function kengyoExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        ' Only keys listed in the Select are written, since there is no Case Else, so any other
        ' row is dropped. Column 2 is read, but every writing case replaces it with a fixed name,
        ' so element names never come from the file. Each line still needs four fields. Example:
        ' 計,a,b,5000 gives <当期製品製造減価の内訳_計>5000</当期製品製造減価の内訳_計>.
        Dim strHeaderNo As String = ""

        Dim s1 As String = ""    ' 第一引数の文字列を格納する変数
        Dim s2 As String = ""    ' 第二引数の文字列を格納する変数

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)

        Do While srRow.Peek() > -1

            Dim splittedLine() As String           ' 分割した文字列を格納する

            splittedLine = srRow.ReadLine.Split(",")

            strHeaderNo = splittedLine(0)

            s1 = splittedLine(2)
            s2 = splittedLine(3)

            Select Case strHeaderNo
                ' The four 小計 keys and the 当期製品製造原価内訳当期製品製造原価 heading key have empty bodies and
                ' produce no element. The match is exact, including the full-width space.
                Case "材料費材料費　小計"
                    ' 小計は出力しない

                Case "労務費労務費　小計"

                Case "外注費外注費　小計"

                Case "経費経費　小計"

                Case "兼業事業売上原価内訳期首商品（製品）たな卸高"
                    s1 = "兼業事業売上原価_期首商品製品たな卸高"
                    itemExpVal(xw, s1, s2)

                Case "兼業事業売上原価内訳当期商品仕入高"
                    s1 = "兼業事業売上原価_当期商品仕入高"
                    itemExpVal(xw, s1, s2)

                Case "兼業事業売上原価内訳当期製品製造原価"
                    '見出し

                Case "合計"
                    s1 = "兼業事業売上原価_合計"
                    itemExpVal(xw, s1, s2)

                Case "期末商品（製品）たな卸高"
                    s1 = "兼業事業売上原価_期末商品製品たな卸高"
                    itemExpVal(xw, s1, s2)

                Case "兼業事業売上原価"
                    s1 = "兼業事業売上原価_兼業事業売上原価合計"
                    itemExpVal(xw, s1, s2)


                ' Keys must match the whole column-0 text, so the bare 当期製品製造原価 key further down
                ' is a separate case from these 内訳 keys.
                Case "当期製品製造原価内訳材料費"
                    s1 = "当期製品製造減価の内訳_材料費"
                    itemExpVal(xw, s1, s2)

                Case "当期製品製造原価内訳労務費"
                    s1 = "当期製品製造減価の内訳_労務費"
                    itemExpVal(xw, s1, s2)

                Case "当期製品製造原価内訳経費"
                    s1 = "当期製品製造減価の内訳_経費"
                    itemExpVal(xw, s1, s2)

                Case "当期製品製造原価内訳うち外注加工費"
                    s1 = "当期製品製造減価の内訳_うち外注加工費"
                    itemExpVal(xw, s1, s2)

                Case "当期製品製造原価内訳小計"
                    s1 = "当期製品製造減価の内訳_小計"
                    itemExpVal(xw, s1, s2)

                Case "期首仕掛品たな卸高"
                    s1 = "当期製品製造減価の内訳_期首仕掛品たな卸高"
                    itemExpVal(xw, s1, s2)

                Case "計"
                    s1 = "当期製品製造減価の内訳_計"
                    itemExpVal(xw, s1, s2)

                Case "期末仕掛品たな卸高"
                    s1 = "当期製品製造減価の内訳_期末仕掛品たな卸高"
                    itemExpVal(xw, s1, s2)

                Case "当期製品製造原価"
                    s1 = "当期製品製造減価の内訳_当期製品製造原価合計"
                    itemExpVal(xw, s1, s2)

            End Select

        Loop

        Return True

    End Function

    ''' <summary>
    ''' Writes the element even when szVal is empty, so every writing case always yields an element,
    ''' with no text when the amount is blank.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean

        xw.WriteElementString(szCntName, szVal)

        itemExpVal = True

    End Function


End Module
