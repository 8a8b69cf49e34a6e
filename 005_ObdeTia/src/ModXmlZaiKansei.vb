' Builds the 完成工事原価報告書 XML at ObdeTia.ModMain.szgXmlFname from SinRow.txt, a Shift_JIS
' comma-separated file in the temp folder. makeZaiKanseiXmlFile opens the root and report elements
' and hands the open reader to kanseiExport. kanseiExport turns each line into an element through
' itemExpVal, skipping the subtotal rows and renaming three rows by their column-0 key.
Option Strict Off
Option Explicit On
Module ModXmlZaiKansei


    ''' <summary>
    ''' An exception passes out after the Finally closes the writer and the reader. XmlWriter.Create
    ''' replaces any existing file at that path.
    ''' </summary>
    Public Function makeZaiKanseiXmlFile() As Boolean

        Dim szTmpPath As String = ObdeTia.ModFolder.GetTmpFolder
        ObdeTia.ModFolder.AppendBackslash(szTmpPath)
        Dim szPageFullPath As String = szTmpPath & "SinPage.txt" ' 入力元ファイルパス

        Const sFnameInRow As String = "SinRow.txt"
        Dim szRowFullPath As String = szTmpPath & sFnameInRow   ' 入力元ファイルパス
        Dim szContentsPath As String = ObdeTia.ModMain.szgXmlFname ' ****_contents.xml

        Dim sr2 As New System.IO.StreamReader(szRowFullPath, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim xw As Xml.XmlWriter = Nothing
        Try
            Dim myXws As System.Xml.XmlWriterSettings = ObdeTia.ModXmlWriter.getXwSetting()
            xw = Xml.XmlWriter.Create(szContentsPath, myXws)

            ' ヘッダ部を書き込み
            xw.WriteStartElement("申請書")


            ' タグはカスタム簿項目名
            xw.WriteStartElement("完成工事原価報告書")

            ' 法人内容出力
            Call kanseiExport(xw, sr2)

            xw.WriteEndElement() ' </完成工事原価報告書>

            xw.WriteEndElement() ' </申請書>

            xw.Flush() 'バッファリングされているコンテンツを書き込む

        Finally
            If xw IsNot Nothing Then xw.Close()
            sr2.Close()
        End Try

        Return True

    End Function

    ' 完成工事原価の出力を追加
    Private Function kanseiExport(ByRef xw As Xml.XmlWriter, ByRef srRow As System.IO.StreamReader) As Boolean
        ' Column 0 selects the case, column 2 is the default element name and column 3 is the
        ' value; column 1 is not read. Example: 経費うち人件費,a,b,1200 gives <うち人件費>1200</うち人件費>.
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
                ' The four 小計 keys have empty bodies, so those rows write nothing. The match is
                ' exact, including the full-width space.
                Case "材料費材料費　小計"
                    ' 小計は出力しない

                Case "労務費労務費　小計"

                Case "外注費外注費　小計"

                Case "経費経費　小計"

                Case "労務費うち労務外注費"
                    s1 = "うち労務外注費"
                    itemExpVal(xw, s1, s2)
                Case "経費うち人件費"
                    s1 = "うち人件費"
                    itemExpVal(xw, s1, s2)
                Case "完成工事原価"
                    s1 = "完成工事原価合計"
                    itemExpVal(xw, s1, s2)

                Case Else
                    itemExpVal(xw, s1, s2)

            End Select

        Loop

        Return True

    End Function

    ''' <summary>
    ''' Skips blank values, so a row with no amount leaves no element.
    ''' </summary>
    Private Function itemExpVal(ByRef xw As Xml.XmlWriter, ByVal szCntName As String, ByVal szVal As String) As Boolean

        If szVal.Length > 0 Then

            xw.WriteElementString(szCntName, szVal)

        End If

        itemExpVal = True

    End Function


End Module
