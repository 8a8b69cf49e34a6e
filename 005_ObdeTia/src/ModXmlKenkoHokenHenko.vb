''' <summary>
''' Writes the health-insurance enrolment XML document: it overwrites the output file, writes the
''' root tag as plain text, and appends the single per-form file through
''' ModXmlKessanHenko.appendKenkoHokenXmlFile before closing the root.
''' </summary>
Module ModXmlKenkoHokenHenko
    '-------------------------------------------------------------------------------
    '	機能：健康保険等の加入状況XMLファイル作成処理
    '-------------------------------------------------------------------------------
    Public Function makeKenkohokenHenkoXmlFile() As Boolean
        '出力するXMLファイル名の作成
        Dim szOutputFname As String = ModMain.szgXmlFname
        Dim szFnameHeader As String
        ' The prefix uses szgSinseibi rather than the szgKimatuGEM used by the settlement modules;
        ' the helper appends "07_3_KenkoHoken.xml" to it.
        szFnameHeader = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"

        Dim swOutputFile As New System.IO.StreamWriter(szOutputFname, False, System.Text.Encoding.GetEncoding("utf-8"))
        swOutputFile.NewLine = vbLf                     '改行コードをLFとする
        swOutputFile.Write("<申請書>" & swOutputFile.NewLine)   'ルートタグ書き込み

        ModXmlKessanHenko.appendKenkoHokenXmlFile(swOutputFile, szFnameHeader)

        swOutputFile.Write("</申請書>" & swOutputFile.NewLine)  'ルートタグ書き込み
        swOutputFile.Close()

        Return True
    End Function


End Module
