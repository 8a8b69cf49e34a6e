' Builds one combined 申請書 document by splicing earlier per-form XML files into a new file as plain
' text. The input names are built from szgXmlFolder, szgDaijinTijiCodeKyokaNo and szgSinseibi.
' makeJyokinYakuinHosaninTuikaHenkoXmlFile writes the root tags itself and calls the form
' appenders in a fixed order, and that order is the order of forms in the output.
' makeJyokinYakuinHosaninSakujyoXmlFile does the same with only the certificates and the change
' notice's first page. The numbered appenders gather all matching files under one shared element
' and copy each file's body through a private line-copy helper. A missing or rejected file only
' raises a message box and is left out.
Imports System.Xml

Module ModXmlKyokaJyokinYakuinHosaninTuikaHenko
    Function makeJyokinYakuinHosaninTuikaHenkoXmlFile() As Boolean

        Dim szXmlFname As String
        Dim szFnameHeader As String
        Dim xmlOut As System.IO.StreamWriter

        szXmlFname = szgXmlFname
        ' Every input path starts with this prefix, e.g. folder + "Kobetu\" + code + "_" + date +
        ' "_" + "Henkotodoke1men.xml". No separator is added before "Kobetu\", so szgXmlFolder
        ' must already end with one.
        szFnameHeader = szgXmlFolder + "Kobetu\" + szgDaijinTijiCodeKyokaNo + "_" + szgSinseibi + "_"

        ' Overwrites the output and writes raw text with no XML declaration. Spliced lines go out
        ' exactly as read, so their indentation and escaping must already be right.
        xmlOut = New System.IO.StreamWriter(szXmlFname, False, System.Text.Encoding.GetEncoding("utf-8"))
        xmlOut.NewLine = vbLf
        xmlOut.Write("<申請書>" + xmlOut.NewLine)

        ' These calls and the ones below set the order inside 申請書: certificates, officer
        ' histories, assistant histories, the change notice's first page, then the two experience
        ' statements.
        appendJyokinYakuinShomeishoXmlFile(xmlOut, szFnameHeader)
        appendJyokinYakuinRyakurekishoXmlFile(xmlOut, szFnameHeader)
        appendJyokinYakuinHosaRyakurekishoXmlFile(xmlOut, szFnameHeader)

        Dim szTarget As String
        szTarget = szFnameHeader + "Henkotodoke1men.xml"
        ' The first page is a single unnumbered file. If it is missing, rejected or fails to
        ' append, a distinct message is shown, the page is left out, and the document is still
        ' completed.
        If System.IO.File.Exists(szTarget) Then
            If ModXmlReader.checkXmlContent(szTarget, "申請書", "変更届出書第一面") = False Then
                MsgBox("「変更届出書第一面」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(xmlOut, szTarget) = False Then
                    MsgBox("「変更届出書第一面」XML追加に失敗しました", MsgBoxStyle.Information, title:="JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「変更届出書第一面」XMLファイルがありませんでした", MsgBoxStyle.Information, title:="JCIP XML出力")
        End If

        appendJyokinYakuinNinteiChoshoXmlFile(xmlOut, szFnameHeader)
        appendJyokinYakuinHosaNinteiChoshoXmlFile(xmlOut, szFnameHeader)

        xmlOut.Write("</申請書>" + xmlOut.NewLine)

        xmlOut.Close()

        ' True comes back whenever no exception escapes, even if every form was skipped.
        Return True
    End Function

    ''' <summary>
    ''' Variant holding only the certificate forms and the first page. It uses the same prefix and
    ''' message handling as the function above.
    ''' </summary>
    Function makeJyokinYakuinHosaninSakujyoXmlFile() As Boolean

        Dim szXmlFname As String
        Dim szFnameHeader As String
        Dim xmlOut As System.IO.StreamWriter

        szXmlFname = szgXmlFname
        szFnameHeader = szgXmlFolder + "Kobetu\" + szgDaijinTijiCodeKyokaNo + "_" + szgSinseibi + "_"

        xmlOut = New System.IO.StreamWriter(szXmlFname, False, System.Text.Encoding.GetEncoding("utf-8"))
        xmlOut.NewLine = vbLf
        xmlOut.Write("<申請書>" + xmlOut.NewLine)

        appendJyokinYakuinShomeishoXmlFile(xmlOut, szFnameHeader)

        Dim szTarget As String
        szTarget = szFnameHeader + "Henkotodoke1men.xml"
        If System.IO.File.Exists(szTarget) Then
            If ModXmlReader.checkXmlContent(szTarget, "申請書", "変更届出書第一面") = False Then
                MsgBox("「変更届出書第一面」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(xmlOut, szTarget) = False Then
                    MsgBox("「変更届出書第一面」XML追加に失敗しました", MsgBoxStyle.Information, title:="JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「変更届出書第一面」XMLファイルがありませんでした", MsgBoxStyle.Information, title:="JCIP XML出力")
        End If

        xmlOut.Write("</申請書>" + xmlOut.NewLine)

        xmlOut.Close()

        Return True
    End Function

    ''' <summary>
    ''' Single-file form: checkXmlContent must accept the file for 申請書 and this form name before
    ''' ModXmlWriter.appendXmlFile gets it. Each of the three outcomes has its own message.
    ''' </summary>
    Sub appendJyokinYakuinHosaNinteiChoshoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String)

        Dim szTarget As String

        szTarget = szFnameHeader + "JyokinYakuinHosaNinteiChosho.xml"
        If System.IO.File.Exists(szTarget) Then
            If ModXmlReader.checkXmlContent(szTarget, "申請書", "常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書") = False Then
                MsgBox("「常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, szTarget) = False Then
                    MsgBox("「常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書」XML追加に失敗しました", MsgBoxStyle.Information, title:="JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「常勤役員等を直接に補佐する者が有する業務経験の認定に関する調書」XMLファイルがありませんでした", MsgBoxStyle.Information, title:="JCIP XML出力")
        End If

    End Sub

    Sub appendJyokinYakuinNinteiChoshoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String)

        Dim szTarget As String

        szTarget = szFnameHeader + "JyokinYakuinNinteiChosho.xml"
        If System.IO.File.Exists(szTarget) Then
            If ModXmlReader.checkXmlContent(szTarget, "申請書", "常勤役員等が有する業務経験の認定に関する調書") = False Then
                MsgBox("「常勤役員等が有する業務経験の認定に関する調書」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, szTarget) = False Then
                    MsgBox("「常勤役員等が有する業務経験の認定に関する調書」XML追加に失敗しました", MsgBoxStyle.Information, title:="JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「常勤役員等が有する業務経験の認定に関する調書」XMLファイルがありませんでした", MsgBoxStyle.Information, title:="JCIP XML出力")
        End If
    End Sub

    ''' <summary>
    ''' Probes numbers 001 to 100 and does not stop at a gap, so files 001 and 003 are both taken.
    ''' Format(7, "000") gives "007", so the path is prefix +
    ''' "0721_JyokinYakuinRyakurekisho_007.xml".
    ''' </summary>
    Sub appendJyokinYakuinRyakurekishoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String)

        Dim lp As Long
        lp = 1
        Dim lCount As Long
        lCount = 0
        Dim szNo As String
        Dim szTarget As String
        ' The cap is 100 probes whatever exists, so a file numbered above 100 is never read.
        While lp <= 100  ' ファイル数上限
            szNo = Format(lp, "000")
            szTarget = szFnameHeader + "0721_JyokinYakuinRyakurekisho_" + szNo + ".xml"
            If System.IO.File.Exists(szTarget) Then
                If ModXmlReader.checkXmlContent(szTarget, "申請書", "常勤役員等の略歴書") = False Then
                    MsgBox("「常勤役員等の略歴書」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
                Else
                    ' The wrapper opens only before the first accepted file and closes only if
                    ' lCount > 0. All accepted files therefore share one element, and no accepted
                    ' file means no element at all. A rejected file is not counted.
                    If lCount = 0 Then
                        sw.Write(vbTab + "<常勤役員等の略歴書>" + sw.NewLine)
                    End If
                    If appendJyokinYakuinRyakurekisho(sw, szTarget) = False Then
                        MsgBox("「常勤役員等の略歴書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    lCount = lCount + 1
                End If
            End If
            lp = lp + 1
        End While

        If lCount > 0 Then
            sw.Write(vbTab + "</常勤役員等の略歴書>" + sw.NewLine)
        End If

    End Sub

    ''' <summary>
    ''' Drops the first three lines unread, then copies lines verbatim until one containing the
    ''' form's closing tag, which stops the copy and is not written. If no line holds that tag,
    ''' everything to end of file is copied. For correct nesting the input must be UTF-8 with the
    ''' form's opening tag within its first three lines.
    ''' </summary>
    Private Function appendJyokinYakuinRyakurekisho(ByRef sw As System.IO.StreamWriter, ByVal szFname As String) As Boolean
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))

        Dim sRead As String
        sRead = ""

        'header
        sRead = sr.ReadLine()
        sRead = sr.ReadLine()
        sRead = sr.ReadLine()

        ' content
        While sr.Peek() > -1
            sRead = sr.ReadLine
            If InStr(sRead, "</常勤役員等の略歴書>") > 0 Then
                Exit While
            Else
                sw.Write(sRead + sw.NewLine)
            End If
        End While

        sr.Close()

        Return True
    End Function

    ''' <summary>
    ''' Same probe-and-wrap scan as appendJyokinYakuinRyakurekishoXmlFile, over
    ''' 0722_JyokinYakuinHosaRyakurekisho_001 to _100, under one shared 常勤役員等を直接に補佐する者の略歴書 element.
    ''' </summary>
    Sub appendJyokinYakuinHosaRyakurekishoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String)

        Dim lp As Long
        lp = 1
        Dim lCount As Long
        lCount = 0
        Dim szNo As String
        Dim szTarget As String
        While lp <= 100  ' ファイル数上限
            szNo = Format(lp, "000")
            szTarget = szFnameHeader + "0722_JyokinYakuinHosaRyakurekisho_" + szNo + ".xml"
            If System.IO.File.Exists(szTarget) Then
                If ModXmlReader.checkXmlContent(szTarget, "申請書", "常勤役員等を直接に補佐する者の略歴書") = False Then
                    MsgBox("「常勤役員等を直接に補佐する者の略歴書」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
                Else
                    If lCount = 0 Then
                        sw.Write(vbTab + "<常勤役員等を直接に補佐する者の略歴書>" + sw.NewLine)
                    End If
                    If appendJyokinYakuinHosaRyakurekisho(sw, szTarget) = False Then
                        MsgBox("「常勤役員等を直接に補佐する者の略歴書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    lCount = lCount + 1
                End If
            End If
            lp = lp + 1
        End While

        If lCount > 0 Then
            sw.Write(vbTab + "</常勤役員等を直接に補佐する者の略歴書>" + sw.NewLine)
        End If

    End Sub
    ''' <summary>
    ''' Same three-line skip and copy as appendJyokinYakuinRyakurekisho, stopping at this form's
    ''' closing tag.
    ''' </summary>
    Private Function appendJyokinYakuinHosaRyakurekisho(ByRef sw As System.IO.StreamWriter, ByVal szFname As String) As Boolean
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))

        Dim sRead As String
        sRead = ""

        'header
        sRead = sr.ReadLine()
        sRead = sr.ReadLine()
        sRead = sr.ReadLine()

        ' content
        While sr.Peek() > -1
            sRead = sr.ReadLine
            If InStr(sRead, "</常勤役員等を直接に補佐する者の略歴書>") > 0 Then
                Exit While
            Else
                sw.Write(sRead + sw.NewLine)
            End If
        End While

        sr.Close()

        Return True
    End Function

    ''' <summary>
    ''' Numbered scan over 072_JyokinYakuinHosaShomeisho_001 to _100. Both builders call it first,
    ''' so certificates come directly after the 申請書 opening tag when any are present.
    ''' </summary>
    Sub appendJyokinYakuinShomeishoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String)

        Dim lp As Long
        lp = 1
        Dim lCount As Long
        lCount = 0
        Dim szNo As String
        Dim szTarget As String
        While lp <= 100  ' ファイル数上限
            szNo = Format(lp, "000")
            szTarget = szFnameHeader + "072_JyokinYakuinHosaShomeisho_" + szNo + ".xml"
            If System.IO.File.Exists(szTarget) Then
                If ModXmlReader.checkXmlContent(szTarget, "申請書", "常勤役員等及び当該常勤役員等を直接に補佐する者の証明書") = False Then
                    MsgBox("「常勤役員等及び当該常勤役員等を直接に補佐する者の証明書」XMLファイルが異常です", MsgBoxStyle.Information, title:="JCIP XML出力")
                Else
                    If lCount = 0 Then
                        sw.Write(vbTab + "<常勤役員等及び当該常勤役員等を直接に補佐する者の証明書>" + sw.NewLine)
                    End If

                    If appendJyokinYakuinShomeisho(sw, szTarget) = False Then
                        MsgBox("「常勤役員等及び当該常勤役員等を直接に補佐する者の証明書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    lCount = lCount + 1
                End If
            End If
            lp = lp + 1
        End While

        If lCount > 0 Then
            sw.Write(vbTab + "</常勤役員等及び当該常勤役員等を直接に補佐する者の証明書>" + sw.NewLine)
        End If

    End Sub
    ''' <summary>
    ''' Line copy for certificate files. It skips three lines and stops at the certificate form's
    ''' closing tag.
    ''' </summary>
    Private Function appendJyokinYakuinShomeisho(ByRef sw As System.IO.StreamWriter, ByVal szFname As String) As Boolean
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))

        Dim sRead As String
        sRead = ""

        'header
        sRead = sr.ReadLine()
        sRead = sr.ReadLine()
        sRead = sr.ReadLine()

        ' content
        While sr.Peek() > -1
            sRead = sr.ReadLine
            If InStr(sRead, "</常勤役員等及び当該常勤役員等を直接に補佐する者の証明書>") > 0 Then
                Exit While
            Else
                sw.Write(sRead + sw.NewLine)
            End If
        End While

        sr.Close()

        Return True
    End Function
End Module
