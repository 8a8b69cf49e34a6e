''' <summary>
''' Assembles a settlement-change filing as one XML document by concatenating separately produced
''' per-form XML files rather than building elements. makeKessanHenkoXmlFile opens the output,
''' writes the root tag as raw text, and calls each append helper with the same StreamWriter and
''' file-name prefix, so the call order fixes the order of sections. Each helper derives a file name
''' from the prefix, checks it with checkXmlContent against the root 申請書 and an expected form
''' element, appends it, and shows an information message and moves on when the file is missing,
''' fails the check or fails to append. The helpers are Public and are reused by the
''' health-insurance and individual variants.
''' </summary>
Module ModXmlKessanHenko
    '-------------------------------------------------------------------------------
    '	機能：決算変更届XMLファイル作成処理（経営規模等も兼ねる）
    '-------------------------------------------------------------------------------
    Public Function makeKessanHenkoXmlFile() As Boolean
        '出力するXMLファイル名の作成
        Dim szOutputFname As String = ModMain.szgXmlFname
        Dim szFnameHeader As String
        ' For example, with szgDaijinTijiCodeKyokaNo "A" and szgKimatuGEM "B", the helpers look
        ' for files such as szgXmlFolder & "Kobetu\A_B_04_SiyoNinzu.xml".
        szFnameHeader = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgKimatuGEM & "_"

        ' Append is False, so earlier output at this path is overwritten; no XML declaration is
        ' written, only the raw root tag.
        Dim swOutputFile As New System.IO.StreamWriter(szOutputFname, False, System.Text.Encoding.GetEncoding("utf-8"))
        swOutputFile.NewLine = vbLf                     '改行コードをLFとする
        swOutputFile.Write("<申請書>" & swOutputFile.NewLine)   'ルートタグ書き込み

        ' Every helper returns True even when its file was skipped, so a missing form leaves a gap
        ' in the document without stopping the later sections or the closing root tag.
        appendKessanHenkoTodokeXmlFile(swOutputFile, szFnameHeader)

        appendKojiKeirekiXmlFile(swOutputFile, szFnameHeader)

        appendChoku3XmlFile(swOutputFile, szFnameHeader)

        appendSiyoNinzuXmlFile(swOutputFile, szFnameHeader)

        appendKenkoHokenXmlFile(swOutputFile, szFnameHeader)

        appendSiyoninIchiranXmlFile(swOutputFile, szFnameHeader)

        appendZaimuHojinXmlFile(swOutputFile, szFnameHeader)

        swOutputFile.Write("</申請書>" & swOutputFile.NewLine)  'ルートタグ書き込み
        ' Close flushes the buffered text; the helpers only write to the shared writer and never
        ' close it, so the file is completed here.
        swOutputFile.Close()

        Return True

    End Function

    ''' <summary>
    ''' Returns True in all three outcomes, so the caller learns of a missing or rejected file only
    ''' through the message box shown here.
    ''' </summary>
    Public Function appendKessanHenkoTodokeXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Dim szSeijoFname As String

        '決算変更届ファイル追記処理
        szSeijoFname = szFnameHeader & "KessanHenkotodoke.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            ' ElseIf makes the append run only after checkXmlContent accepts the file, so a
            ' rejected file is never copied into the output.
            If checkXmlContent(szSeijoFname, "申請書", "変更届出書決算変更届出用") = False Then
                MsgBox("「決算変更届」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「決算変更届」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「決算変更届」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same check-then-append pattern as the settlement form, applied to the file ending
    ''' 11_SiyoninIchiran.xml.
    ''' </summary>
    Public Function appendSiyoninIchiranXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Dim szSeijoFname As String

        '使用人の一覧表ファイル追記処理
        szSeijoFname = szFnameHeader & "11_SiyoninIchiran.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "建設業施行令第3条に規定する使用人の一覧表") = False Then
                MsgBox("「建設業施行令第3条に規定する使用人の一覧表」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「建設業施行令第3条に規定する使用人の一覧表」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「建設業施行令第3条に規定する使用人の一覧表」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same pattern for 07_3_KenkoHoken.xml; ModXmlKenkoHokenHenko calls this with a prefix built
    ''' from the application date, so the prefix decides which copy is read.
    ''' </summary>
    Public Function appendKenkoHokenXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Dim szSeijoFname As String

        '健康保険等の加入状況ファイル追記処理
        szSeijoFname = szFnameHeader & "07_3_KenkoHoken.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "健康保険等の加入状況") = False Then
                MsgBox("「健康保険等の加入状況」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「健康保険等の加入状況」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「健康保険等の加入状況」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same pattern for 04_SiyoNinzu.xml, checked against the 使用人数 element.
    ''' </summary>
    Public Function appendSiyoNinzuXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Dim szSeijoFname As String

        '使用人数
        szSeijoFname = szFnameHeader & "04_SiyoNinzu.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "使用人数") = False Then
                MsgBox("「使用人数」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「使用人数」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「使用人数」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same pattern for 03_Choku3.xml, whose expected element is the three-year construction amount
    ''' form.
    ''' </summary>
    Public Function appendChoku3XmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Dim szSeijoFname As String

        '直前3年の各事業年度における工事施工金額
        szSeijoFname = szFnameHeader & "03_Choku3.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "直前3年の各事業年度における工事施工金額") = False Then
                MsgBox("「直前3年の各事業年度における工事施工金額」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「直前3年の各事業年度における工事施工金額」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「直前3年の各事業年度における工事施工金額」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Collects up to 30 numbered construction-history files and puts all accepted ones inside a
    ''' single 工事経歴書 element written here, so the output has one enclosing section around the
    ''' appended content.
    ''' </summary>
    Public Function appendKojiKeirekiXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        '【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】【工事経歴書】
        Dim iFileCnt As Long = 1
        Dim iAppendedFileCnt As Long = 0
        Dim szFileCnt As String = ""
        Dim szTgtFname As String = ""

        iFileCnt = 1
        ' Every number from 01 to 30 is probed and the loop does not stop at a gap: if 01 and 03
        ' exist but 02 does not, both are appended in numeric order. Files numbered above 30 are
        ' never read.
        Do
            ' Two-digit padding: 1 gives "01" and 12 gives "12", so the third file is the prefix
            ' followed by "02_KojiKeireki_03.xml".
            szFileCnt = Format(iFileCnt, "00")
            szTgtFname = szFnameHeader & "02_KojiKeireki_" & szFileCnt & ".xml"
            If System.IO.File.Exists(szTgtFname) = True Then
                ' A file that fails the check is skipped and not counted, so it neither opens the
                ' parent element nor adds content.
                If checkXmlContent(szTgtFname, "申請書", "工事経歴書") = False Then
                    MsgBox("「工事経歴書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                Else
                    ' The parent start tag is written only before the first accepted file,
                    ' indented one tab under the root; when no file is accepted, none is written.
                    If iAppendedFileCnt = 0 Then
                        'まず、工事経歴書 タグ出力　親タグの出力
                        sw.Write(vbTab & "<工事経歴書>" & sw.NewLine)
                    End If
                    If appendXmlFileKk(sw, szTgtFname) = False Then
                        MsgBox("「工事経歴書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    ' Counted even when the append fails, because the start tag has already been
                    ' written and this count decides below whether the matching end tag is
                    ' emitted.
                    iAppendedFileCnt += 1
                End If
            End If
            iFileCnt += 1
        Loop Until iFileCnt > 30
        ' Closes the parent only if it was opened, keeping the start and end tags paired.
        If iAppendedFileCnt > 0 Then
            sw.Write(vbTab & "</工事経歴書>" & sw.NewLine)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Appends the corporate financial statements as six independent files in a fixed order: base
    ''' settings, balance sheet, income statement, construction cost report, changes in equity, and
    ''' notes. Each uses the same check-then-append pattern, so a missing or rejected statement is
    ''' reported and the rest are still appended.
    ''' </summary>
    Public Function appendZaimuHojinXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        '【財務】：法人新規設置(2)
        '-------------------------------------------------------------------------------
        '   財務諸表基本情報ヘッダー
        '-------------------------------------------------------------------------------
        Dim szSeijoFname As String

        '財務諸表基本情報ファイル追記処理
        szSeijoFname = szFnameHeader & "zaikihon.xml"
        ' zaikihon.xml is also read by the individual variant in ModXmlKessanHenkoKojin, with the
        ' same expected element.
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "財務諸表基本設定") = False Then
                MsgBox("「財務諸表基本設定」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「財務諸表基本設定」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「財務諸表基本設定」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '-------------------------------------------------------------------------------
        '	貸借対照表
        '-------------------------------------------------------------------------------
        '貸借対照表XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaihoutai.xml"
        ' The balance sheet and income statement here expect the corporate _法人 element names; the
        ' individual variant reads different files for these two.
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "貸借対照表_法人") = False Then
                MsgBox("「貸借対照表_法人」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「貸借対照表_法人」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「貸借対照表_法人」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '-------------------------------------------------------------------------------
        '	損益計算書
        '-------------------------------------------------------------------------------
        '損益計算書XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaihouson.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "損益計算書_法人") = False Then
                MsgBox("「損益計算書_法人」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「損益計算書_法人」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「損益計算書_法人」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '-------------------------------------------------------------------------------
        '	完成工事原価報告書
        '-------------------------------------------------------------------------------
        '完成工事原価報告書XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaikansei.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "完成工事原価報告書") = False Then
                MsgBox("「完成工事原価報告書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「完成工事原価報告書」XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「完成工事原価報告書」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '-------------------------------------------------------------------------------
        '	株主資本等変動計算書
        '-------------------------------------------------------------------------------
        '株主資本等変動計算書XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaihendo.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "株主資本等変動計算書") = False Then
                MsgBox("「株主資本等変動計算書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「株主資本等変動計算書」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「株主資本等変動計算書」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '-------------------------------------------------------------------------------
        '	注記表
        '-------------------------------------------------------------------------------
        '注記表XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaichuki.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "注記表") = False Then
                MsgBox("「注記表」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「注記表」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「注記表」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        ' Returns True however many of the six files were appended.
        Return True
    End Function

End Module
