''' <summary>
''' Each function builds one XML file at ModMain.szgXmlFname: it opens a writer that overwrites the
''' file, writes the 申請書 root element, and passes the same writer and a file-name prefix to a fixed
''' series of append routines in other modules. The order of the calls sets the order of sections
''' inside the root. The two functions differ only in which routines they call. Both close the
''' writer in Finally and return True.
''' </summary>
Module ModJyutaruEigyosho
    Public Function makeJyutaruEigyoshoSinsetuXmlFile() As Boolean
        Dim szXmlFname As String = ModMain.szgXmlFname
        ' The prefix is the XML folder, a Kobetu subfolder, the code and the date, joined by
        ' underscores and ending in one. For example, "D:\x\", "K" and "S" give
        ' "D:\x\Kobetu\K_S_".
        Dim szXmlFolderKobetu As String = ModMain.szgXmlFolder & "Kobetu\" & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgSinseibi & "_"
        Dim sw As New IO.StreamWriter(szXmlFname, False, System.Text.Encoding.GetEncoding("utf-8")) 'Shift JIS->"Shift_JIS", UTF-8->"utf-8"
        Try
        ' Setting vbLf makes every sw.NewLine written here or by the callees end with LF only.
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)
        ModXmlKyokaSinsei.appendSeiyakushoXmlFile(sw, szXmlFolderKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, szXmlFolderKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendJitumuKeikenShomeishoXmlFile(sw, szXmlFolderKobetu) 'D03_5.実務経験証明書（新規に届出区分指定されたDIV）
        ModXmlSenninGijyutushaSinkiKosin.appendSidoKantokutekiJitumuKeikenShomeishoXmlFile(sw, szXmlFolderKobetu)
        ModXmlKessanHenko.appendSiyoninIchiranXmlFile(sw, szXmlFolderKobetu)
        ModXmlKyokaSinsei.appendSiyoninChoshoXmlFile(sw, szXmlFolderKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendHenkotodoke2221menXmlFile(sw, szXmlFolderKobetu)
        ModXmlHaigyoAll.appendHenkotodoke2222menXmlFile(sw, szXmlFolderKobetu)
        ' If an append call throws, this closing tag is skipped and the file is left incomplete,
        ' though Finally still closes it.
        sw.Write("</申請書>" & sw.NewLine)
        Finally
        sw.Close()
        End Try
        ' Failure shows up as an exception rather than as False.
        Return True
    End Function
    Public Function makeJyutaruEigyoshoHaisiXmlFile() As Boolean
        Dim szXmlFname As String = ModMain.szgXmlFname
        Dim szXmlFolderKobetu As String = ModMain.szgXmlFolder & "Kobetu\" & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgSinseibi & "_"
        Dim sw As New IO.StreamWriter(szXmlFname, False, System.Text.Encoding.GetEncoding("utf-8")) 'Shift JIS->"Shift_JIS", UTF-8->"utf-8"
        Try
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)
        ModXmlSenninGijyutushaSinkiKosin.appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, szXmlFolderKobetu)
        ModXmlKessanHenko.appendSiyoninIchiranXmlFile(sw, szXmlFolderKobetu)
        ModXmlSenninGijyutushaSinkiKosin.appendHenkotodoke2221menXmlFile(sw, szXmlFolderKobetu)
        ModXmlHaigyoAll.appendHenkotodoke2222menXmlFile(sw, szXmlFolderKobetu)
        ' This call is made only by this function, so its section comes last before the root
        ' closes.
        ModXmlHaigyoAll.appendTodokedeshoXmlFile(sw, szXmlFolderKobetu)
        sw.Write("</申請書>" & sw.NewLine)
        Finally
        sw.Close()
        End Try
        Return True
    End Function
End Module
