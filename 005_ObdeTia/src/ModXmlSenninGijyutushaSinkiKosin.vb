' Builds merged application XML files by writing the 申請書 root tags by hand, with LF line breaks
' and no XML declaration, then copying sections from per-form files under the Kobetu folder of
' szgXmlFolder. Every source file name starts with a prefix made from szgDaijinTijiCodeKyokaNo and
' szgSinseibi, and every source file must pass checkXmlContent before any of it is copied. The
' numbered certificate forms, 001 to 100, are merged under one shared section tag by removing each
' file's own wrappers. Problems are shown in message boxes and do not stop the remaining sections.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml

Module ModXmlSenninGijyutushaSinkiKosin
    ''' <summary>
    ''' The output holds only the 届出書 section from &lt;header&gt;223_Todokedesho.xml. When that file
    ''' is missing or fails the check, only the empty 申請書 root is written. Returns True once the
    ''' file is written.
    ''' </summary>
    Public Function makeSenninGijyutushaSakujyoXmlFile() As Boolean
        Dim fnameXml As String = szgXmlFname
        ' The prefix is a plain concatenation, so it resolves only when szgXmlFolder ends with a
        ' path separator. For example, the 届出書 source is the prefix followed by
        ' 223_Todokedesho.xml.
        Dim fnameHeader As String = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"
        Dim fname As String
        ' False overwrites any existing output file rather than appending to it.
        Dim sw As New StreamWriter(fnameXml, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf

        sw.Write("<申請書>" & sw.NewLine)
        fname = fnameHeader & "223_Todokedesho.xml"
        If File.Exists(fname) = True Then
            '届書
            If checkXmlContent(fname, "申請書", "届出書") = False Then
                ' A file that fails the check is reported and skipped, which leaves the root
                ' element empty.
                MsgBox("「届出書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, fname) = False Then
                    MsgBox("「届出書」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「届出書」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        Return True
    End Function


    ''' <summary>
    ''' Sections appear in the order of the calls below. Each append reports only its own problem,
    ''' so the rest still runs. Returns True once the file is written.
    ''' </summary>
    Public Function makeSenninGijyutushaSinkiKosinXmlFile() As Boolean
        Dim fnameXml As String = szgXmlFname
        Dim fnameHeader As String = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"
        Dim sw As New StreamWriter(fnameXml, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf

        sw.Write("<申請書>" & sw.NewLine)

        '専任技術者証明書
        appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, fnameHeader)

        '実務経験年数
        appendJitumuKeikenShomeishoXmlFile(sw, fnameHeader)

        '指導監督的実務経験
        appendSidoKantokutekiJitumuKeikenShomeishoXmlFile(sw, fnameHeader)

        '変更届_表
        appendHenkotodoke2221menXmlFile(sw, fnameHeader)

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()

        Return True

    End Function

    ''' <summary>
    ''' Same as makeSenninGijyutushaSinkiKosinXmlFile but with only the 専任技術者証明書 and 変更届出書第一面
    ''' sections, in that order.
    ''' </summary>
    Public Function makeSenninGijyutushaKotaiSakujyoXmlFile() As Boolean
        Dim fnameXml As String = szgXmlFname
        Dim fnameHeader As String = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"
        Dim sw As New StreamWriter(fnameXml, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf

        sw.Write("<申請書>" & sw.NewLine)

        '専任技術者証明書
        appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, fnameHeader)

        '変更届_表
        appendHenkotodoke2221menXmlFile(sw, fnameHeader)

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()

        Return True

    End Function

    ''' <summary>
    ''' Appends the 変更届出書第一面 section from Henkotodoke1men.xml. ModXmlShogoHenko and
    ''' ModXmlSiyoninHenko also call it.
    ''' </summary>
    Public Sub appendHenkotodoke2221menXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        Dim fname As String = szFnameHeader & "Henkotodoke1men.xml"
        If File.Exists(fname) = True Then
            '変更届
            If checkXmlContent(fname, "申請書", "変更届出書第一面") = False Then
                MsgBox("「変更届出書第一面」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                ' Exiting here keeps a file with the wrong layout out of the output.
                Exit Sub
            End If
            If ModXmlWriter.appendXmlFile(sw, fname) = False Then
                MsgBox("「変更届出書第一面」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                Exit Sub
            End If
        Else
            MsgBox("「変更届出書第一面」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

    End Sub

    ''' <summary>
    ''' Appends the 専任技術者証明書新規変更 section from 08_SenninGijyutushaShomeisho.xml. A missing or
    ''' malformed file is reported and nothing is written for it.
    ''' </summary>
    Public Sub appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        Dim fname As String = szFnameHeader & "08_SenninGijyutushaShomeisho.xml"
        If File.Exists(fname) = True Then
            '専任技術者証明書（新規・変更）
            If checkXmlContent(fname, "申請書", "専任技術者証明書新規変更") = False Then
                MsgBox("「専任技術者証明書（新規・変更）」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                Exit Sub
            End If
            If ModXmlWriter.appendXmlFile(sw, fname) = False Then
                MsgBox("「専任技術者証明書（新規・変更）」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                Exit Sub
            End If
        Else
            MsgBox("「専任技術者証明書（新規・変更）」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
            Exit Sub
        End If

    End Sub
    Public Sub appendSidoKantokutekiJitumuKeikenShomeishoXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        ' Only numbers 001 to 100 are probed. Every number is tried, so gaps are allowed: files
        ' 001 and 005 are both merged.
        Const nMaxNum As Long = 100
        Dim fcnt As Long = 1

        Dim fcnt_fin As Long = 0
        Dim nameNum As String = ""
        Dim fnameXml As String = ""

        fcnt = 1
        Do
            ' Format$ pads the number to three digits, so 7 becomes "007" and the name ends in
            ' 10_SidoJitumuKeikenShomeisho_007.xml.
            nameNum = Format$(fcnt, "000")
            fnameXml = szFnameHeader & "10_SidoJitumuKeikenShomeisho_" & nameNum & ".xml"
            If File.Exists(fnameXml) = True Then
                '増  add 指導実務経験証明書

                If checkXmlContent(fnameXml, "申請書", "指導監督的実務経験証明書") = False Then
                    MsgBox("「指導監督的実務経験証明書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                Else
                    ' fcnt_fin stays 0 until a numbered file has passed the check, so the shared
                    ' opening tag is written at most once.
                    If fcnt_fin = 0 Then
                        sw.Write(vbTab & "<指導監督的実務経験証明書>" & sw.NewLine)
                    End If

                    If appendSidoKantoku(sw, fnameXml) = False Then
                        MsgBox("「指導監督的実務経験証明書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    ' The count is raised after the append whatever its result, so a failed append
                    ' still leads to the closing tag.
                    fcnt_fin += 1
                End If
            End If

            fcnt += 1
        Loop While fcnt <= nMaxNum

        ' The closing tag is written whenever any numbered file passed the check.
        If fcnt_fin > 0 Then
            sw.Write(vbTab & "</指導監督的実務経験証明書>" & sw.NewLine)
        End If

    End Sub
    ''' <summary>
    ''' Copies the body of one certificate file. It skips the first three lines, then copies each
    ''' line verbatim until a line containing the section closing tag, dropping that line and the
    ''' root closing tag after it. The copied lines keep their own indentation and nest inside the
    ''' shared wrapper written by the caller.
    ''' </summary>
    Public Function appendSidoKantoku(ByRef sw As StreamWriter, ByVal szFname As String) As Boolean
        Dim reader As New StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))

        '1行目は不要
        '<?xml version="1.0" encoding="utf-8"?>
        '2行目は不要
        '<申請書>
        Dim read As String = ""
        read = reader.ReadLine
        read = reader.ReadLine
        '3行目は不要
        '<指導監督的実務経験証明書>
        read = reader.ReadLine
        ' Relies on checkXmlContent having confirmed the layout. Every path returns True, and a
        ' read error throws instead.
        While reader.Peek > -1
            read = reader.ReadLine
            If InStr(read, "</指導監督的実務経験証明書>", CompareMethod.Binary) > 0 Then
                Exit While
            End If
            sw.Write(read & sw.NewLine)
        End While
        reader.Close()
        Return True

    End Function


    ''' <summary>
    ''' Same scan as appendSidoKantokutekiJitumuKeikenShomeishoXmlFile, for
    ''' 09_JitumuKeikenShomeisho_001.xml to _100.xml under one shared 実務経験証明書 wrapper.
    ''' </summary>
    Public Sub appendJitumuKeikenShomeishoXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        Const nMaxNum As Long = 100
        Dim fcnt As Long = 1

        Dim fcnt_fin As Long = 0
        Dim nameNum As String = ""
        Dim fnameXml As String = ""

        fcnt = 1
        Do
            nameNum = Format$(fcnt, "000")
            fnameXml = szFnameHeader & "09_JitumuKeikenShomeisho_" & nameNum & ".xml"
            If File.Exists(fnameXml) = True Then
                '増  add 実務経験証明書

                If checkXmlContent(fnameXml, "申請書", "実務経験証明書") = False Then
                    MsgBox("「実務経験証明書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                Else
                    ' The opening tag is written just before the first valid file's body, so when
                    ' no file is valid neither tag appears.
                    If fcnt_fin = 0 Then
                        sw.Write(vbTab & "<実務経験証明書>" & sw.NewLine)
                    End If

                    If appendJitumuKeiken(sw, fnameXml) = False Then
                        MsgBox("「実務経験証明書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    fcnt_fin += 1
                End If
            End If

            fcnt += 1
        Loop While fcnt <= nMaxNum

        If fcnt_fin > 0 Then
            sw.Write(vbTab & "</実務経験証明書>" & sw.NewLine)
        End If

    End Sub
    ''' <summary>
    ''' Same line copy as appendSidoKantoku, but it ends at the 実務経験証明書 closing tag.
    ''' </summary>
    Private Function appendJitumuKeiken(ByRef sw As StreamWriter, ByVal szFname As String) As Boolean
        Dim reader As New StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))

        '1行目は不要
        '<?xml version="1.0" encoding="utf-8"?>
        '2行目は不要
        '<申請書>
        Dim read As String = ""
        read = reader.ReadLine
        read = reader.ReadLine
        '3行目は不要
        '<実務経験証明書>
        read = reader.ReadLine
        While reader.Peek > -1
            read = reader.ReadLine
            If InStr(read, "</実務経験証明書>", CompareMethod.Binary) > 0 Then
                Exit While
            End If
            sw.Write(read & sw.NewLine)
        End While
        reader.Close()
        Return True

    End Function

End Module
