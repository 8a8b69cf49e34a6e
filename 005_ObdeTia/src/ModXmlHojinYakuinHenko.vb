''' <summary>
''' Writes the XML file at szgXmlFname as plain text: it opens the root "申請書", appends four
''' fragments from the Kobetu folder in the commented order, and closes the root. Three appenders
''' come from ModXmlKyokaSinsei and one from ModXmlSenninGijyutushaSinkiKosin, and each handles its
''' own missing or invalid file.
''' </summary>
Module ModXmlHojinYakuinHenko
    Public Function makeHojinYakuinHenkoXmlFile() As Boolean
        Dim fname As String
        Dim fnameKobetu As String

        fname = ModMain.szgXmlFname
        ' This is the same prefix the other builders use, so they all read from the same set of
        ' individual files.
        fnameKobetu = ModMain.szgXmlFolder & "Kobetu\" _
                & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgSinseibi & "_"

        ' False overwrites any existing file.
        Dim sw = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        '04：役員一覧
        ModXmlKyokaSinsei.appendYakuinIchiranXmlFile(sw, fnameKobetu)
        '06：誓約書
        ModXmlKyokaSinsei.appendSeiyakushoXmlFile(sw, fnameKobetu)
        '11：許可申請者調書
        ModXmlKyokaSinsei.appendKyokaSinseishaChoshoXmlFile(sw, fnameKobetu)
        '第１面
        ModXmlSenninGijyutushaSinkiKosin.appendHenkotodoke2221menXmlFile(sw, fnameKobetu)

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        Return True
    End Function
End Module
