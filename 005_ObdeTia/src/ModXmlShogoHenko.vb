Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text

Module ModXmlShogoHenko
    ''' <summary>
    ''' Merges the per-form files under Kobetu in the call order below, and the result has no XML
    ''' declaration. Returns True once the file is written.
    ''' </summary>
    Public Function makeShogoHenkoXmlFile() As Boolean
        Dim fnameXml As String = szgXmlFname
        Dim fnameHeader As String = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"
        Dim sw As New StreamWriter(fnameXml, False, System.Text.Encoding.GetEncoding("utf-8"))
        Try
        sw.NewLine = vbLf

        sw.Write("<申請書>" & sw.NewLine)

        '経営業務の管理責任者等一覧表
        ModXmlKyokaSinsei.appendYakuinIchiranXmlFile(sw, fnameHeader)

        '許可申請者調書(事業所補足)
        ModXmlKyokaSinsei.appendKyokaSinseishaChoshoXmlFile(sw, fnameHeader)

        '株式会社　追加
        ModXmlKyokaSinsei.appendKabunusiChoshoXmlFile(sw, fnameHeader)

        '変更届_表
        ModXmlSenninGijyutushaSinkiKosin.appendHenkotodoke2221menXmlFile(sw, fnameHeader)


        sw.Write("</申請書>" & sw.NewLine)
        Finally
            sw.Close()
        End Try

        Return True
    End Function

End Module
