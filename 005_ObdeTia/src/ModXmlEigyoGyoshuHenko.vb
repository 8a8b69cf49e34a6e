''' <summary>
''' Writes the XML file at szgXmlFname as plain text: it opens the root "申請書", appends five
''' fragments from the Kobetu folder in a fixed order, and closes the root. Each append call handles
''' its own missing or invalid file, so the root is closed even when fragments are absent.
''' </summary>
Module ModXmlEigyoGyoshuHenko
    ''' <summary>
    ''' 営業所新規、業種追加
    ''' </summary>
    ''' <returns></returns>
    Public Function makeEigyoshoGyoshuHenkoXmlFile() As Boolean
        Dim fname As String
        Dim fnameKobetu As String

        fname = ModMain.szgXmlFname
        ' The prefix combines szgDaijinTijiCodeKyokaNo and szgSinseibi; each append routine adds
        ' its own file name to it.
        fnameKobetu = ModMain.szgXmlFolder & "Kobetu\" _
                & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgSinseibi & "_"

        ' False overwrites any existing file instead of appending to it.
        Dim sw = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        ' The order of these calls is the order of the elements in the output.
        ModXmlSenninGijyutushaSinkiKosin.appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, fnameKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendJitumuKeikenShomeishoXmlFile(sw, fnameKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendSidoKantokutekiJitumuKeikenShomeishoXmlFile(sw, fnameKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendHenkotodoke2221menXmlFile(sw, fnameKobetu)
        ModXmlHaigyoAll.appendHenkotodoke2222menXmlFile(sw, fnameKobetu)

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        Return True
    End Function
End Module
