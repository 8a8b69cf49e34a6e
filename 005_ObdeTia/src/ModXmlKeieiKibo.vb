''' <summary>
''' Assembles one UTF-8 XML filing from form files already written to a per-applicant subfolder,
''' wrapping their content in a single 申請書 root. Each function opens the output file named in
''' ModMain and writes the opening root. Then, for each form, it checks that the file exists and
''' that checkXmlContent accepts its root and form element, and only then passes the shared
''' StreamWriter to ModXmlWriter.appendXmlFile. Any problem is reported in a message box and that
''' form is skipped, so the output can hold fewer forms than expected. The writer stays open across
''' every append and is closed only after the closing root is written.
''' </summary>
Module ModXmlKeieiKibo
    ''' <summary>
    ''' Builds the total-score request, which holds only the evaluation application form.
    ''' </summary>
    Public Function makeSogoHyoteichiXmlFile() As Boolean
        Dim fname As String
        Dim fnameKobetu As String

        fname = ModMain.szgXmlFname
        ' Every form file name starts with this prefix; for example, a folder "X\", code "A" and
        ' period "B" give "X\Kobetu\A_B_", so the form below is read from
        ' "X\Kobetu\A_B_25_11_KeieiKibo.xml".
        fnameKobetu = ModMain.szgXmlFolder & "Kobetu\" _
                & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgKimatuGEM & "_"

        ' Append is False, so any earlier output at this path is overwritten rather than extended.
        Dim sw = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding("utf-8"))
        ' With NewLine set to vbLf, each sw.NewLine written here is a single LF rather than CR LF.
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        Dim wFname As String = fnameKobetu & "25_11_KeieiKibo.xml"
        If System.IO.File.Exists(wFname) Then
            ' The form is taken from its root and form element, not from its file name alone.
            If checkXmlContent(wFname, "申請書", "経営規模等評価申請書総合評定値請求書") = False Then
                MsgBox("「経営規模等評価申請書」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                ' The same open writer is passed in, so the form's content lands after the opening
                ' root and before the closing root written below.
                If ModXmlWriter.appendXmlFile(sw, wFname) = False Then
                    MsgBox("「経営規模等評価申請書」のXML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「経営規模等評価申請書」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        ' True is returned even when the form was missing, invalid or failed to append; the caller
        ' learns of these only through the message boxes.
        Return True

    End Function

    ''' <summary>
    ''' Builds the full evaluation filing. A missing or invalid form gives a message and is left
    ''' out, while the remaining forms are still appended in this order.
    ''' </summary>
    Public Function makeKeieiKiboXmlFile() As Boolean
        Dim fname As String
        Dim fnameKobetu As String

        fname = ModMain.szgXmlFname
        fnameKobetu = ModMain.szgXmlFolder & "Kobetu\" _
                & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgKimatuGEM & "_"

        Dim sw = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        ' This first block matches the one in makeSogoHyoteichiXmlFile; this filing differs only
        ' in the forms appended after it.
        Dim wFname As String = fnameKobetu & "25_11_KeieiKibo.xml"
        If System.IO.File.Exists(wFname) Then
            If checkXmlContent(wFname, "申請書", "経営規模等評価申請書総合評定値請求書") = False Then
                MsgBox("「経営規模等評価申請書」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, wFname) = False Then
                    MsgBox("「経営規模等評価申請書」のXML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「経営規模等評価申請書」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
        ' The remaining forms follow the same exists, check and append pattern, and the order of
        ' these blocks fixes the order of the forms inside the root.
        Dim sKankodaka As String =
                                fnameKobetu & "25_11_1_KeieiKiboKankodaka.xml"
        If System.IO.File.Exists(sKankodaka) Then
            If checkXmlContent(sKankodaka, "申請書",
                                "工事種類別完成工事高工事種類別元請完成工事高") = False Then
                MsgBox("「工事種類別完成工事高」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, sKankodaka) = False Then
                    MsgBox("「工事種類別完成工事高」のXML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「工事種類別完成工事高」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
        Dim sEngMeibo As String =
                                fnameKobetu & "25_11_1_EngMeibo.xml"
        If System.IO.File.Exists(sEngMeibo) Then
            If checkXmlContent(sEngMeibo, "申請書",
                                "技術職員名簿") = False Then
                MsgBox("「技術職員名簿」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, sEngMeibo) = False Then
                    MsgBox("「技術職員名簿」のXML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「技術職員名簿」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If

        Dim sSonota As String =
                                fnameKobetu & "25_11_3_KeieiKibosonota.xml"
        If System.IO.File.Exists(sSonota) Then
            ' The expected form name passed here joins two headings into one string, as the first
            ' form's name does.
            If checkXmlContent(sSonota, "申請書",
                                "その他の審査項目社会性等") = False Then
                MsgBox("「その他の審査項目」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, sSonota) = False Then
                    MsgBox("「その他の審査項目申請書」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「その他の審査項目申請書」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
        ' Unlike the files above, this name and the next two have no 25_11 part, so with prefix
        ' "X\Kobetu\A_B_" this reads "X\Kobetu\A_B_3_KeizokuKoyo.xml".
        Dim sContinuousEmp As String =
                                fnameKobetu & "3_KeizokuKoyo.xml"
        If System.IO.File.Exists(sContinuousEmp) Then
            If checkXmlContent(sContinuousEmp, "申請書",
                                "継続雇用制度の適用を受けている技術職員名簿") = False Then
                MsgBox("「継続雇用制度の適用を受けている技術職員名簿」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, sContinuousEmp) = False Then
                    MsgBox("「継続雇用制度の適用を受けている技術職員名簿」のXML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「継続雇用制度の適用を受けている技術職員名簿」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
        Dim sCPDRecord As String =
                                fnameKobetu & "4_CpdGijyutushaMeibo.xml"
        If System.IO.File.Exists(sCPDRecord) Then
            If checkXmlContent(sCPDRecord, "申請書",
                                "CPD単位を取得した技術者名簿") = False Then
                MsgBox("「CPD単位を取得した技術者名簿」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, sCPDRecord) = False Then
                    MsgBox("「CPD単位を取得した技術者名簿」のXML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「CPD単位を取得した技術者名簿」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If

        Dim sWorkerMeibo As String =
                                fnameKobetu & "5_GinoushaMeibo.xml"
        If System.IO.File.Exists(sWorkerMeibo) Then
            If checkXmlContent(sWorkerMeibo, "申請書",
                                "技能者名簿") = False Then
                MsgBox("「技能者名簿」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, sWorkerMeibo) = False Then
                    MsgBox("「技能者名簿」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「技能者名簿」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
        '20230814
        If IsDate(szgKimatubi) Then
            ' CDate parses using the current culture.
            Dim d As Date = CDate(szgKimatubi)
            ' This form is included only when the period end is on or after this cutoff; an
            ' unparseable szgKimatubi skips it with no message at all.
            Dim day As Date = New Date(2023, 8, 14)
            ' A period end exactly on the cutoff qualifies, since the test is >= and the cutoff
            ' has no time part.
            If d >= day Then
                Dim sShugyoRireki As String = fnameKobetu & "6_ShugyoRireki.xml"
                If System.IO.File.Exists(sShugyoRireki) Then
                    If checkXmlContent(sShugyoRireki, "申請書", "建設工事に従事する者の就業履歴を蓄積するために必要な措置を実施した旨の誓約書及び情報共有に関する同意書") = False Then
                        MsgBox("「就業履歴蓄積の同意書」XMLファイルが異常です", vbInformation, "JCIP XML出力")
                    Else
                        If ModXmlWriter.appendXmlFile(sw, sShugyoRireki) = False Then
                            MsgBox("「就業履歴蓄積の同意書」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                        End If
                    End If
                Else
                    ' A missing file is reported only when the date test passed; earlier period
                    ' ends never look for this file.
                    MsgBox("「就業履歴蓄積の同意書」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
                End If
            End If
        End If

        ' The closing root is written in every case, so the file is well-formed even if every form
        ' was left out.
        sw.Write("</申請書>" & sw.NewLine)
        ' Closing here, after every block, is what flushes all appended content to disk.
        sw.Close()
        ' As in the first function, True is returned no matter how many forms were skipped.
        Return True
    End Function
End Module
