' Merges separately prepared XML parts of a construction-business permit application into one
' UTF-8 file at szgXmlFname. The three public entry points differ only in which business-office
' list parts they include, and all of them call the private builder. The builder writes the 申請書
' root by hand and then calls one append function per part in a fixed order, which becomes the
' order of the sections in the output. Each append function builds a path from a shared prefix
' plus its own file name, checks the file with checkXmlContent, and copies it with appendXmlFile.
' Any problem is reported with a message box instead of stopping the merge.
Option Strict On
Option Explicit On
Module ModXmlKyokaSinsei
    ''' <summary>
    ''' Passes both flags as True. Because the builder tests bSinkiKosin first, both the new-permit
    ''' and the renewal office lists are included, new-permit first.
    ''' </summary>
    Public Function GyoshuTuikaHanTokuSinkiKosinXmlFile() As Boolean
        Return makeKyokaSinseiSinkiKosinXmlFile(True, True)
    End Function

    ''' <summary>
    ''' Includes only the new-permit office list, since bSinki is True and bSinkiKosin is False.
    ''' </summary>
    Public Function makeKyokaSinseiSinkiXmlFile() As Boolean
        Return makeKyokaSinseiSinkiKosinXmlFile(True, False)
    End Function

    ''' <summary>
    ''' Includes only the renewal office list, through the Else branch of the builder.
    ''' </summary>
    Public Function makeKyokaSinseiKosinXmlFile() As Boolean
        Return makeKyokaSinseiSinkiKosinXmlFile(False, False)
    End Function

    ''' <summary>
    ''' bSinkiKosin takes precedence, and bSinki matters only when bSinkiKosin is False. Returns
    ''' True whenever no exception is raised, because each append reports its own failures by
    ''' message box and still returns True.
    ''' </summary>
    Private Function makeKyokaSinseiSinkiKosinXmlFile(ByVal bSinki As Boolean, ByVal bSinkiKosin As Boolean) As Boolean
        Dim szOutFpath = szgXmlFname
        ' Shared prefix for every part file. For example, with szgDaijinTijiCodeKyokaNo "A" and
        ' szgKimatuGEM "B", the new-permit office list is looked up as szgXmlFolder &
        ' "Kobetu\A_B_01_1_EigyoIchiranSinki.xml".
        Dim szXmlFnameHead As String = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgKimatuGEM & "_"

        ' False overwrites any existing output file instead of adding to it.
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(szOutFpath, False, System.Text.Encoding.GetEncoding("utf-8"))

        ' Every line this builder writes ends in LF alone rather than CRLF.
        sw.NewLine = vbLf
        ' The root is written as plain text so that the part contents copied in below land between
        ' this opening tag and the closing tag written at the end. A part that is skipped simply
        ' leaves no section.
        sw.Write("<申請書>" & sw.NewLine)

        '建設業許可申請書
        appendKyokaSinseishoXmlFile(sw, szXmlFnameHead)

        '役員等の一覧表
        appendYakuinIchiranXmlFile(sw, szXmlFnameHead)

        '営業所一覧表
        If bSinkiKosin Then
            ' Both office lists go in only when bSinkiKosin is set, with the new-permit list ahead
            ' of the renewal list.
            appendEigyoshoIchiranSinkiXmlFile(sw, szXmlFnameHead)
            appendEigyoshoIchiranKosinXmlFile(sw, szXmlFnameHead)
        ElseIf bSinki Then
            appendEigyoshoIchiranSinkiXmlFile(sw, szXmlFnameHead)
        Else
            appendEigyoshoIchiranKosinXmlFile(sw, szXmlFnameHead)
        End If

        '専任技術者一覧表
        appendSenninGijyutushaIchiranhyoXmlFile(sw, szXmlFnameHead)

        '工事経歴書
        appendKojiKeirekiXmlFile(sw, szXmlFnameHead)

        '直前3年の各事業年度における工事施工金額
        appendChoku3XmlFile(sw, szXmlFnameHead)

        '使用人数
        appendSiyoNinzuXmlFile(sw, szXmlFnameHead)

        '誓約書
        appendSeiyakushoXmlFile(sw, szXmlFnameHead)

        '経営業務の管理責任者証明書
        appendKeieiGyomuKanriSekininshaShomeishoXmlFile(sw, szXmlFnameHead)

        '経営業務の管理責任者に関する略歴書
        appendKeieiGyomuKanriSekininshaRyakurekishoXmlFile(sw, szXmlFnameHead)

        '常勤役員等証明書
        appendJyokinYakuinShomeishoXmlFile(sw, szXmlFnameHead)
        '常勤役員等・補佐人の略歴書
        appendJyokinYakuinRyakurekishoXmlFile(sw, szXmlFnameHead)
        appendJyokinYakuinHosaRyakurekishoXmlFile(sw, szXmlFnameHead)

        appendKenkoHokenXmlFile(sw, szXmlFnameHead)

        '専任技術者証明書
        appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, szXmlFnameHead)
        '実務経験
        appendJitumuKeikenShomeishoXmlFile(sw, szXmlFnameHead)
        '指導監督的実務経験
        appendSidoKantokutekiJitumuKeikenShomeishoXmlFile(sw, szXmlFnameHead)

        '建設業施行令第3条に規定する使用人の一覧表
        appendSiyoninIchiranXmlFile(sw, szXmlFnameHead)

        '許可申請者の住所生年月日等に関する調書
        appendKyokaSinseishaChoshoXmlFile(sw, szXmlFnameHead)

        '建設業施行令第3条に規定する使用人の住所生年月日等に関する調書
        appendSiyoninChoshoXmlFile(sw, szXmlFnameHead)

        '株主又は出資者の住所生年月日等に関する調書
        appendKabunusiChoshoXmlFile(sw, szXmlFnameHead)

        '営業の沿革
        appendEigyoEnkakuXmlFile(sw, szXmlFnameHead)

        '所属建設業者団体
        appendShozokuDantaiXmlFile(sw, szXmlFnameHead)

        '主要取引金融機関名
        appendKinyuKikanmeiXmlFile(sw, szXmlFnameHead)

        '経営業務の管理責任者(補佐人)の住所生年月日等に関する調書
        appendKeieiGyomuHosaNinteiChoshoXmlFile(sw, szXmlFnameHead)
        '常勤役員等の住所生年月日等に関する調書
        appendJyokinYakuinNinteiChoshoXmlFile(sw, szXmlFnameHead)
        '常勤役員等（補佐人）の住所生年月日等に関する調書
        appendJyokinYakuinHosaNinteiChoshoXmlFile(sw, szXmlFnameHead)

        '財務諸表
        appendZaimuHojinXmlFile(sw, szXmlFnameHead)

        ' Must follow every append so that the root encloses all parts. Close also writes the
        ' buffered text to disk.
        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        Return True
    End Function


    ''' <summary>
    ''' Every append function in this module has the same three outcomes. A missing file, a False
    ''' from checkXmlContent (given 申請書 as parent and the part's element name as target), or a False
    ''' from appendXmlFile each show an information box naming the part. In every case the function
    ''' returns True, so the caller keeps merging. This one handles 203_KinyuKikanmei.xml.
    ''' </summary>
    Public Function appendKinyuKikanmeiXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "203_KinyuKikanmei.xml"
        Const cszTarget = "主要取引金融機関名"
        Const cszParent = "申請書"
        Dim szKinyuKikanmeiXmlFpath As String = szFnameHeader & cszTargetFname

        ' The content check runs only for an existing file, and the copy runs only after the check
        ' passes, so a part that fails the check is never written into the output.
        If System.IO.File.Exists(szKinyuKikanmeiXmlFpath) = True Then
            If checkXmlContent(szKinyuKikanmeiXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szKinyuKikanmeiXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        ' Returns True even after a failure message, so this value cannot tell the caller whether
        ' the part was added.
        Return True
    End Function

    ''' <summary>
    ''' Handles 202_ShozokuDantai.xml, expecting 所属建設業者団体 under 申請書; the same name appears in each
    ''' message.
    ''' </summary>
    Public Function appendShozokuDantaiXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "202_ShozokuDantai.xml"
        Const cszTarget = "所属建設業者団体"
        Const cszParent = "申請書"
        Dim szShozokuDantaiXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szShozokuDantaiXmlFpath) = True Then
            If checkXmlContent(szShozokuDantaiXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szShozokuDantaiXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 20_EigyoEnkaku.xml with 営業の沿革 as the expected element.
    ''' </summary>
    Public Function appendEigyoEnkakuXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "20_EigyoEnkaku.xml"
        Const cszTarget = "営業の沿革"
        Const cszParent = "申請書"
        Dim szEigyoEnkakuXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szEigyoEnkakuXmlFpath) = True Then
            If checkXmlContent(szEigyoEnkakuXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szEigyoEnkakuXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 14_KabunusiChosho.xml. The element name checked and shown in messages is 株主出資者調書.
    ''' </summary>
    Public Function appendKabunusiChoshoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "14_KabunusiChosho.xml"
        Const cszTarget = "株主出資者調書"
        Const cszParent = "申請書"
        Dim szKabunusiXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szKabunusiXmlFpath) = True Then
            If checkXmlContent(szKabunusiXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szKabunusiXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 13_SiyoninChosho.xml, whose expected element is the full 建設業施行令第3条 employee record
    ''' name.
    ''' </summary>
    Public Function appendSiyoninChoshoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "13_SiyoninChosho.xml"
        Const cszTarget = "建設業施行令第3条に規定する使用人の住所生年月日等に関する調書"
        Const cszParent = "申請書"
        Dim szSiyoninXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szSiyoninXmlFpath) = True Then
            If checkXmlContent(szSiyoninXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szSiyoninXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 12_KyokaSinseishaChosho.xml, expecting the applicant record element
    ''' 許可申請者の住所生年月日等に関する調書 directly under 申請書.
    ''' </summary>
    Public Function appendKyokaSinseishaChoshoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "12_KyokaSinseishaChosho.xml"
        Const cszTarget = "許可申請者の住所生年月日等に関する調書"
        Const cszParent = "申請書"
        Dim szKyokaSinseishaXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szKyokaSinseishaXmlFpath) = True Then
            If checkXmlContent(szKyokaSinseishaXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szKyokaSinseishaXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 06_Seiyakusho.xml with 誓約書 as the expected element.
    ''' </summary>
    Public Function appendSeiyakushoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "06_Seiyakusho.xml"
        Const cszTarget = "誓約書"
        Const cszParent = "申請書"
        Dim szSeiyakushoXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szSeiyakushoXmlFpath) = True Then
            If checkXmlContent(szSeiyakushoXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szSeiyakushoXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 01_4_SenninGijyutushaIchiran.xml with 専任技術者一覧表 as the expected element.
    ''' </summary>
    Public Function appendSenninGijyutushaIchiranhyoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "01_4_SenninGijyutushaIchiran.xml"
        Const cszTarget = "専任技術者一覧表"
        Const cszParent = "申請書"
        Dim szSenninIchiranXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szSenninIchiranXmlFpath) = True Then
            If checkXmlContent(szSenninIchiranXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szSenninIchiranXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Renewal office list from 01_22_EigyoIchiranKosin.xml, expecting 営業所一覧表更新. The builder calls
    ''' it unless only the new-permit list is wanted.
    ''' </summary>
    Public Function appendEigyoshoIchiranKosinXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "01_22_EigyoIchiranKosin.xml"
        Const cszTarget = "営業所一覧表更新"
        Const cszParent = "申請書"
        Dim szEigyoIchiranKosinXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szEigyoIchiranKosinXmlFpath) = True Then
            If checkXmlContent(szEigyoIchiranKosinXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szEigyoIchiranKosinXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' New-permit office list from 01_1_EigyoIchiranSinki.xml, expecting 営業所一覧表新規許可等. The builder
    ''' calls it for new-permit builds and for builds that include both lists.
    ''' </summary>
    Public Function appendEigyoshoIchiranSinkiXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "01_1_EigyoIchiranSinki.xml"
        Const cszTarget = "営業所一覧表新規許可等"
        Const cszParent = "申請書"
        Dim szEigyoIchiranSinkiXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szEigyoIchiranSinkiXmlFpath) = True Then
            If checkXmlContent(szEigyoIchiranSinkiXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szEigyoIchiranSinkiXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 01_1_YakuinIchiran.xml with 役員等の一覧表 as the expected element; it is the second part
    ''' merged.
    ''' </summary>
    Public Function appendYakuinIchiranXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "01_1_YakuinIchiran.xml"
        Const cszTarget = "役員等の一覧表"
        Const cszParent = "申請書"
        Dim szYakuinIchiranXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szYakuinIchiranXmlFpath) = True Then
            If checkXmlContent(szYakuinIchiranXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szYakuinIchiranXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles 01_Kyokasinseisho.xml with 建設業許可申請書 as the expected element. It is the first part
    ''' merged, right after the root opens.
    ''' </summary>
    Public Function appendKyokaSinseishoXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        Const cszTargetFname = "01_Kyokasinseisho.xml"
        Const cszTarget = "建設業許可申請書"
        Const cszParent = "申請書"
        Dim szKyokaSinseishoXmlFpath As String = szFnameHeader & cszTargetFname

        If System.IO.File.Exists(szKyokaSinseishoXmlFpath) = True Then
            If checkXmlContent(szKyokaSinseishoXmlFpath, cszParent, cszTarget) = False Then
                MsgBox("「" & cszTarget & "」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If appendXmlFile(sw, szKyokaSinseishoXmlFpath) = False Then
                    MsgBox("「" & cszTarget & "」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & cszTarget & "」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        Return True
    End Function

End Module
