''' <summary>
''' Builds the same settlement-change document for an individual business rather than a corporation.
''' makeKessanHenkoKojinXmlFile writes the raw root tag and calls six ModXmlKessanHenko helpers in
''' the same order as the corporate version. It finishes with appendZaimuKojinXmlFile, which appends
''' three financial files instead of the corporate six. All sections share one StreamWriter that is
''' opened and closed here, and every helper reports problems by message box and returns True.
''' </summary>
Module ModXmlKessanHenkoKojin
    '-------------------------------------------------------------------------------
    '	機能：決算変更届XMLファイル作成処理（経営規模等も兼ねる）
    '-------------------------------------------------------------------------------
    Public Function makeKessanHenkoKojinXmlFile() As Boolean
        '出力するXMLファイル名の作成
        Dim szOutputFname As String = ModMain.szgXmlFname
        Dim szFnameHeader As String
        'szFnameHeader は、以下のとおり 2014.6の会計変更より実装
        szFnameHeader = szgXmlFolder & "Kobetu\" & szgDaijinTijiCodeKyokaNo & "_" & szgKimatuGEM & "_"

        ' Overwrites any existing file at szgXmlFname; the writer stays open across all helper
        ' calls and is closed only after the root end tag.
        Dim swOutputFile As New System.IO.StreamWriter(szOutputFname, False, System.Text.Encoding.GetEncoding("utf-8"))
        swOutputFile.NewLine = vbLf                     '改行コードをLFとする
        swOutputFile.Write("<申請書>" & swOutputFile.NewLine)   'ルートタグ書き込み

        ' Section order matches makeKessanHenkoXmlFile up to the financial part; changing it
        ' changes the order of sections in the output document.
        ModXmlKessanHenko.appendKessanHenkoTodokeXmlFile(swOutputFile, szFnameHeader)

        ModXmlKessanHenko.appendKojiKeirekiXmlFile(swOutputFile, szFnameHeader)

        ModXmlKessanHenko.appendChoku3XmlFile(swOutputFile, szFnameHeader)

        ModXmlKessanHenko.appendSiyoNinzuXmlFile(swOutputFile, szFnameHeader)

        ModXmlKessanHenko.appendKenkoHokenXmlFile(swOutputFile, szFnameHeader)
        ModXmlKessanHenko.appendSiyoninIchiranXmlFile(swOutputFile, szFnameHeader)


        '【財務】：個人新規設置(4)
        '-------------------------------------------------------------------------------
        '	財務諸表基本情報
        '-------------------------------------------------------------------------------
        appendZaimuKojinXmlFile(swOutputFile, szFnameHeader)

        swOutputFile.Write("</申請書>" & swOutputFile.NewLine)  'ルートタグ書き込み
        swOutputFile.Close()
        Return True

    End Function

    ''' <summary>
    ''' Appends base settings, the individual balance sheet and the individual income statement in
    ''' that order, each with the check-then-append pattern used in ModXmlKessanHenko. The
    ''' base-settings file and its expected element are the same as in the corporate financial part;
    ''' the other two files are zaikojtai.xml and zaikojson.xml, which expect the _個人 element names.
    ''' </summary>
    Public Function appendZaimuKojinXmlFile(ByVal sw As System.IO.StreamWriter, ByVal szFnameHeader As String) As Boolean
        '/////////////////////////////////////////////////////////////////////////////
        '/////////////////////////////////////////////////////////////////////////////
        '/////////////////////////////////////////////////////////////////////////////
        '	財務諸表基本情報XMLファイル出力
        '-------------------------------------------------------------------------------
        Dim szSeijoFname As String

        '財務基本情報ファイル追記処理
        szSeijoFname = szFnameHeader & "zaikihon.xml"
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
        '貸借対照表_個人XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaikojtai.xml"
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "貸借対照表_個人") = False Then
                MsgBox("「貸借対照表_個人」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「貸借対照表_個人」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「貸借対照表_個人」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '-------------------------------------------------------------------------------
        '	損益計算書
        '-------------------------------------------------------------------------------
        '損益計算書個人XMLファイル追記処理
        szSeijoFname = szFnameHeader & "zaikojson.xml"
        ' Each statement is handled independently, so a missing balance sheet does not prevent the
        ' income statement from being appended.
        If System.IO.File.Exists(szSeijoFname) = True Then
            If checkXmlContent(szSeijoFname, "申請書", "損益計算書_個人") = False Then
                MsgBox("「損益計算書_個人」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            ElseIf appendXmlFile(sw, szSeijoFname) = False Then
                MsgBox("「損益計算書_個人」のXML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
            End If
        Else
            MsgBox("「損益計算書_個人」XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        Return True
    End Function

End Module
