' Routes a requested output name to the routine that builds that XML or CSV file, and offers
' shared helpers for writing and merging XML. makeXmlFile only dispatches: each case hands back
' the Boolean of the routine it calls. getXwSetting supplies writer settings for the generators.
' appendXmlFile and appendXmlFileKk copy the inner lines of an already written XML file into a
' StreamWriter the caller has open, so separate files can be spliced into one document. They never
' close that writer, so the caller must keep it open across several appends and close it
' afterwards.
Option Strict Off
Option Explicit On

Imports System.Xml

Module ModXmlWriter

    ''' <summary>
    ''' The result comes straight from the matched routine. An unknown name reaches Case Else, which
    ''' shows a message and leaves the function without a Return, so it yields False, the default
    ''' for Boolean.
    ''' </summary>
    Public Function makeXmlFile(ByVal szSheetXml As String) As Boolean

        ' Keys follow two naming styles: bare sheet names such as "ZaiHouTai", and "make...Xml"
        ' style names. Both are plain string matches. A new output needs a Case here with its
        ' exact key string.
        Select Case szSheetXml

            Case "ZaiHouTai" : Return ModXmlZaiHouTai.makeZaiHouTaiXmlFile()
            Case "ZaiHouSon" : Return ModZaiHouSon.makeZaiHouSonXmlFile()
            Case "ZaiKansei" : Return ModXmlZaiKansei.makeZaiKanseiXmlFile()
            Case "ZaiHendo" : Return ModXmlZaiHendo.makeZaiHendoXmlFile()
            Case "ZaiChuki" : Return ModXmlZaiChuki.makeZaiChukiXmlFile()
            Case "ZaiKojTai" : Return ModZaiKojTai.makeZaiKojTaiXmlFile()
            Case "ZaiKojSon" : Return ModXmlZaiKojSon.makeZaiKojSonXmlFile()
            Case "ZaiKengyo" : Return ModXmlZaiKengyo.makeZaiKengyoXmlFile()
            Case "FenvovexSinseisho" : Return ModXmlFenvovexSinseisho.makeFenvovexSinseishoXmlFile()
            Case "FenvovexKanko" : Return ModXmlFenvovexKanko.makeFenvovexKankoXmlFile()
            Case "FenvovexEngMeibo" : Return ModXmlFenvovexEngMeibo.makeFenvovexEngMeiboXmlFile()
            Case "FenvovexEtc" : Return ModXmlFenvovexEtc.makeFenvovexEtcXmlFile()
            Case "FenvovexKeizokuKoyo" : Return ModXmlFenvovexKeizokuKoyo.makeFenvovexKeizokuKoyoXmlFile()
            ' The key says CpdMeibo but the routine is makeFenvovexCpdEngXmlFile, so searching by
            ' key text alone will not find the generator.
            Case "FenvovexCpdMeibo" : Return ModXmlCpdEng.makeFenvovexCpdEngXmlFile()
            Case "FenvovexGinoMeibo" : Return ModXmlGinoMeibo.makeFenvovexGinoMeiboXmlFile()
            Case "FenvovexCcus" : Return ModXmlCcus.makeFenvovexCcusXmlFile()
            Case "KyokaKessanHenko" : Return ModXmlKyokaKessanHenko.makeKyokaKessanHenkoXmlFile()
            Case "KyokaSinseisho" : Return ModXmlKyokaSinseisho.makeKyokaSinseishoXmlFile()
            Case "KyokaYakuinIchiran" : Return ModXmlKyokaYakuiniChiran.makeKyokaYakuinIchiranXmlFile()
            Case "KyokaEigyoIchiranSinki" : Return ModXmlKyokaEigyoIchiranSinki.makeKyokaEigyoIchiranSinkiXmlFile()
            Case "KyokaEigyoIchiranKosin" : Return ModXmlKyokaEigyoIchiranKosin.makeKyokaEigyoIchiranKosinXmlFile()
            Case "KyokaSenninIchiran" : Return ModXmlKyokaSenninGijyuyushaIchiran.makeKyokaSenninGijyutushaIchiranXmlFile()
            Case "KyokaKojiKeireki" : Return ModXmlKyokaKojiKeireki.makeKyokaKojiKeirekiKkXmlFile()
            Case "KyokaChoku3" : Return ModXmlKyokaChoku3.makeKyokaChoku3XmlFile()
            Case "KyokaSiyoNinzu" : Return ModXmlKyokaSiyoNinzu.makeKyokaSiyoNinzuXmlFile()
            Case "KyokaSiyoninIchiran" : Return ModXmlKyokaSiyoninIchiran.makeKyokaSiyoninIchiranXmlFile()
            Case "KyokaSeiyaku" : Return ModXmlKyokaSeiyaku.makeKyokaSeiyakuXmlFile()
            Case "KyokaKeieiKanriSekininshaShomeisho" : Return ModXmlKyokaKeieiKanriShomeisho.makeKyokaKeieiKanriSekininshaShomeishoXmlFile()
            Case "KyokaJyokinYakuinHosaShomeisho" : Return ModXmlKyokaJyokinYakuinShomeisho.makeKyokaJyokinYakuinShomeishoXmlFile()
            Case "KyokaKeieiKanriSekininshaRyakurekisho" : Return ModXmlKyokaKeieKanriRyakurekisho.makeKyokaKeieiKanriSekininshaRyakurekishoXmlFile()
            Case "KyokaJyokinYakuinRyakurekisho" : Return ModXmlKyokaJyokinYakuinRyakurekisho.makeKyokaJyokinYakuinRyakurekishoXmlFile()
            Case "KyokaJyokinYakuinHosaRyakurekisho" : Return ModXmlKyokaJyokinYakuinHosaRyakurekisho.makeKyokaJyokinYakuinHosaRyakurekishoXmlFile()
            Case "KyokaKenkoHoken" : Return ModXmlKyokaKenkoHoken.makeKyokaKenkoHokenXmlFile()
            Case "KyokaSenninGijyutushaShomeishoSinki" : Return ModXmlKyokaSenninGijyutushaSinki.makeKyokaSenninGijyutushaShomeishoSinkiXmlFile()
            Case "KyokaJitumuKeikenShomeisho" : Return ModXmlKyokaJitumuKeikenShomeisho.makeKyokaJitumuKeikenShomeishoXmlFile()
            Case "KyokaSidoJitumuKeikenShomeisho" : Return ModXmlKyokaSidoJitumuKeikenShomeisho.makeKyokaSidoJitumuKeikenShomeishoXmlFile()
            Case "KyokaKyokaSinseishaChosho" : Return ModKyokaSinseishaChosho.makeKyokaSinseishaChoshoXmlFile()
            Case "KyokaSiyoninChosho" : Return ModXmlKyokaSiyoninChosho.makeKyokaSiyoninChoshoXmlFile()
            Case "KyokaKabunusiChosho" : Return ModXmlKyokaKabunusiChosho.makeKyokaKabunusiChoshoXmlFile()
            Case "KyokaEigyoEnkaku" : Return ModXmlKyokaEigyoEnkaku.makeKyokaEigyoEnkakuXmlFile()
            Case "KyokaShozokuDantai" : Return ModXmlKyokaShozokuDantai.makeKyokaShozokuDantaiXmlFile()
            Case "KyokaKinyuKikan" : Return ModXmlKyokaKinyuKikan.makeKyokaKinyuKikanXmlFile()
            Case "KyokaHenkotodoke1men" : Return ModXmlKyokaHenkotodoke1.makeKyokaHenkotodoke1MenXmlFile()
            Case "KyokaHenkotodoke2men" : Return ModXmlKyokaHenkotodoke2.makeKyokaHenkotodoke2MenXmlFile()
            Case "KyokaTodokede" : Return ModXmlKyokaTodokede.makeKyokaTodokedeXmlFile()
            Case "KyokaHaigyotodoke" : Return ModXmlKyokaHaigyo.makeKyokaHaigyotodokeXmlFile()
            Case "KyokaKeieiKanriHosaNinteiChosho" : Return ModXmlKykaKeieiKanriChosho.makeKyokaKeieiKanriHosaNinteiChoshoXmlFile()
            Case "KyokaJyokinYakuinNinteiChosho" : Return ModXmlKyokaJyokinYakuinNinteiChosho.makeKyokaJyokinYakuinNinteiChoshoXmlFile()
            Case "KyokaJyokinYakuinHosaNinteiChosho" : Return ModXmlKyokaJyokinYakuinHosaNinteiChosho.makeKyokaJyokinYakuinHosaNinteiChoshoXmlFile()

            Case "makeKeieiKiboXml" : Return ModXmlKeieiKibo.makeKeieiKiboXmlFile()
            ' One module serves two keys, so ModXmlKeieiKibo must expose both routines. The same
            ' holds for the ModXmlKyokaSinsei, ModXmlKeieishaTuikaHenko, ModXmlHaigyoAll and
            ' ModJyutaruEigyosho groups below.
            Case "makeSogoHyoteichiXml" : Return ModXmlKeieiKibo.makeSogoHyoteichiXmlFile()

            Case "makeZaimuKihonXml" : Return ModXmlZaimuKihon.makeZaimuKihonXmlFile()
            Case "makeKessanHenkoXml" : Return ModXmlKessanHenko.makeKessanHenkoXmlFile()
            Case "makeKessanHenkoKojinXml" : Return ModXmlKessanHenkoKojin.makeKessanHenkoKojinXmlFile()
            Case "makeKyokaSinseiSinkiXml" : Return ModXmlKyokaSinsei.makeKyokaSinseiSinkiXmlFile()
            Case "makeKyokaSinseiKosinXml" : Return ModXmlKyokaSinsei.makeKyokaSinseiKosinXmlFile()
            Case "makeGyoshuTuikaHanTokuSinkiKosinXml" : Return ModXmlKyokaSinsei.GyoshuTuikaHanTokuSinkiKosinXmlFile()
            Case "makeKeieishaTuikaHenkoXml" : Return ModXmlKeieishaTuikaHenko.makeKeieishaTuikaHenkoXmlFile()
            Case "makeKeieishaSakujyoXml" : Return ModXmlKeieishaTuikaHenko.makeKeieishaSakujyoXmlFile()
            Case "makeJyokinYakuinHosaninTuikaHenkoXml" : Return ModXmlKyokaJyokinYakuinHosaninTuikaHenko.makeJyokinYakuinHosaninTuikaHenkoXmlFile()
            Case "makeJyokinYakuinHosaninSakujyoXml" : Return ModXmlKyokaJyokinYakuinHosaninTuikaHenko.makeJyokinYakuinHosaninSakujyoXmlFile()
            Case "makeSenninGijyutushaSinkiKosinXml" : Return ModXmlSenninGijyutushaSinkiKosin.makeSenninGijyutushaSinkiKosinXmlFile()
            Case "makeSenninGijyutushaKotaiSakujyoXml" : Return ModXmlSenninGijyutushaSinkiKosin.makeSenninGijyutushaKotaiSakujyoXmlFile()
            Case "makeSenninGijyutushaEigyoHenkoXml" : Return ModXmlSenninGijyutushaSinkiKosin.makeSenninGijyutushaKotaiSakujyoXmlFile()
            Case "makeSenninGijyutushaSakujyoXml" : Return ModXmlSenninGijyutushaSinkiKosin.makeSenninGijyutushaSakujyoXmlFile()
            Case "makeSiyoninHenkoXml" : Return ModXmlSiyoninHenko.makeSiyoninHenkoXmlFile()
            Case "makeKenkohokenHenkoXml" : Return ModXmlKenkoHokenHenko.makeKenkohokenHenkoXmlFile()
            Case "makeShogoHenkoXml" : Return ModXmlShogoHenko.makeShogoHenkoXmlFile()
            Case "makeHojinYakuinHenkoXml" : Return ModXmlHojinYakuinHenko.makeHojinYakuinHenkoXmlFile()
            Case "makeEigyoshoGyoshuHenkoXml" : Return ModXmlEigyoGyoshuHenko.makeEigyoshoGyoshuHenkoXmlFile()
            Case "makeHaigyoAllXml" : Return ModXmlHaigyoAll.makeHaigyoAllXmlFile()
            Case "makeHaigyoIchibuXml" : Return ModXmlHaigyoAll.makeHaigyoIchibuXmlFile()
            Case "makeJyutaruEigyoshoSinsetuXml" : Return ModJyutaruEigyosho.makeJyutaruEigyoshoSinsetuXmlFile()
            Case "makeJyutaruEigyoshoHaisiXml" : Return ModJyutaruEigyosho.makeJyutaruEigyoshoHaisiXmlFile()
            ' This key calls a routine named chg rather than make, but it is dispatched the same
            ' way and its Boolean is returned unchanged.
            Case "chgKojiKeirekiXml" : Return ModXmlChkKojiKeireki.chgKojiKeirekiXml()

            ' A CSV output is also routed through this XML dispatcher, so callers use a single
            ' entry point for both formats.
            Case "KksBunsekiCsv" : Return ModCsvKksBunseki.makeKksBunsekiCsvFile()
            ' A message box pops up here, so an unknown key interrupts the user rather than
            ' failing silently.
            Case Else
                MsgBox("makeXmlFile() parameter error", MsgBoxStyle.Information, "JCIP XML出力")

        End Select

    End Function

    ''' <summary>
    ''' The result is assigned through the function name, and a new instance is built on every call.
    ''' A caller that changes its settings does not affect other callers.
    ''' </summary>
    Public Function getXwSetting() As XmlWriterSettings

        getXwSetting = New XmlWriterSettings
        With getXwSetting
            .Encoding = System.Text.Encoding.UTF8
            .Indent = True
            .IndentChars = Chr(9)           'TAB
            ' With Indent on, each attribute goes on its own line, indented with the tab set
            ' above.
            .NewLineOnAttributes = True
            ' Output lines end in LF only. Lines copied by appendXmlFile end with the writer's own
            ' NewLine instead.
            .NewLineChars = vbLf            '改行コード
        End With

    End Function

    Public Function appendXmlFile(ByRef sw As IO.StreamWriter, ByVal szFname As String) As Boolean

        'XMLを挿入する
        Dim sr As New IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))
        Dim szBuf As String = ""
        ' If the file has fewer than two lines, ReadLine gives Nothing. Peek then returns -1, so
        ' nothing is written.
        szBuf = sr.ReadLine   '先頭行部分（XMLタグ）は読み飛ばし
        szBuf = sr.ReadLine   'タイトル行は読み飛ばし
        ' Peek returns -1 at end of stream. A file without the closing tag is therefore copied
        ' through to its last line.
        While sr.Peek() > -1

            'データ行を取得
            szBuf = sr.ReadLine()
            ' InStr matches anywhere in the line, so any line holding the closing tag ends the
            ' copy. That line is not written.
            If InStr(szBuf, "</申請書>") > 0 Then
                '取得行が</申請書>なら終了
                Exit While
            End If

            '読込データ行を書き込み
            sw.Write(szBuf + sw.NewLine)
        End While
        ' Only the source reader is closed; sw stays open for the caller's next writes.
        sr.Close()

        Return True

    End Function

    ''' <summary>
    ''' Same as appendXmlFile, but it skips one more leading line and stops at &lt;/工事経歴書&gt;. For
    ''' declaration, &lt;申請書&gt;, &lt;工事経歴書&gt;, &lt;行/&gt;, &lt;/工事経歴書&gt;, &lt;/申請書&gt;, only
    ''' &lt;行/&gt; is written, leaving both wrapper elements to the caller. It always returns True.
    ''' </summary>
    Public Function appendXmlFileKk(ByRef sw As IO.StreamWriter, ByVal szFname As String) As Boolean

        'XMLを挿入する
        Dim sr As New IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))
        Dim szBuf As String = ""
        szBuf = sr.ReadLine    '先頭行部分（XMLタグ）は読み飛ばし
        szBuf = sr.ReadLine    'タイトル行は読み飛ばし
        ' The third line is discarded unread, whatever it holds, so the source must put the 工事経歴書
        ' opening tag exactly there.
        szBuf = sr.ReadLine    '工事経歴書
        While sr.Peek() > -1

            'データ行を取得
            szBuf = sr.ReadLine()
            ' As in appendXmlFile, the matching line and everything after it, including the outer
            ' </申請書>, are never copied.
            If InStr(szBuf, "</工事経歴書>") > 0 Then
                '取得行が</工事経歴書>なら終了
                Exit While
            End If

            '読込データ行を書き込み
            sw.Write(szBuf + sw.NewLine)
        End While
        ' The source file is closed here, but the target writer is left untouched for further
        ' appends.
        sr.Close()

        Return True

    End Function

End Module
