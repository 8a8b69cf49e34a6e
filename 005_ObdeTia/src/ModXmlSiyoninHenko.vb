Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text

Module ModXmlSiyoninHenko
    ''' <summary>
    ''' Same merge pattern: 誓約書, 営業所一覧表, 使用人調書 and 変更届出書第一面, in this order. Returns True once
    ''' the file is written.
    ''' </summary>
    Public Function makeSiyoninHenkoXmlFile() As Boolean
        Dim fnameXml As String = szgXmlFname
        Dim fnameHeader As String = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"
        Dim sw As New StreamWriter(fnameXml, False, System.Text.Encoding.GetEncoding("utf-8"))
        Try
        sw.NewLine = vbLf

        sw.Write("<申請書>" & sw.NewLine)

        '誓約書(各製書)
        ModXmlKyokaSinsei.appendSeiyakushoXmlFile(sw, fnameHeader)

        '営業所一覧表(事業所補足) 追加
        ModXmlKessanHenko.appendSiyoninIchiranXmlFile(sw, fnameHeader)

        '使用人調書(事業所補足)
        ModXmlKyokaSinsei.appendSiyoninChoshoXmlFile(sw, fnameHeader)

        '変更届_表
        ModXmlSenninGijyutushaSinkiKosin.appendHenkotodoke2221menXmlFile(sw, fnameHeader)

        sw.Write("</申請書>" & sw.NewLine)
        Finally
        sw.Close()
        End Try

        Return True
    End Function

End Module
